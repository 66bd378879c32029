using System;
using System.ComponentModel;

namespace ObroVik.MSO
{
	/// <summary>
	/// Shows a ribbon control collection as "(Collection)" in the property grid.
	/// </summary>
	internal class OBDELIXRibbonControlCollectionConverter : CollectionConverter
	{
	}
}
