using System;
using System.ComponentModel;

namespace ObroVik.MSO
{
	/// <summary>
	/// Shows the items of a ribbon combo box, drop-down or gallery as "(Collection)" in the property grid.
	/// </summary>
	internal class OBDELIXRibbonItemCollectionConverter : CollectionConverter
	{
	}
}
