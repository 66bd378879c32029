using System;
using System.ComponentModel.Design;

namespace ObroVik.MSO
{
	/// <summary>
	/// Edits the items of a ribbon combo box, drop-down or gallery; the Add button creates an
	/// OBDELIXRibbonItem.
	/// </summary>
	internal class OBDELIXRibbonItemCollectionEditor : CollectionEditor
	{
		public OBDELIXRibbonItemCollectionEditor(Type type) : base(type)
		{
		}

		protected override Type CreateCollectionItemType()
		{
			return typeof(OBDELIXRibbonItem);
		}
	}
}
