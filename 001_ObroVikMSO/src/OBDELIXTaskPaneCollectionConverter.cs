using System;
using System.ComponentModel;

namespace ObroVik.MSO
{
	/// <summary>
	/// Shows the module's task panes as "(Collection)" in the property grid.
	/// </summary>
	internal class OBDELIXTaskPaneCollectionConverter : CollectionConverter
	{
	}
}
