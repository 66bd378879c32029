using System;

namespace ObroVik.MSO
{
	/// <summary>
	/// Edits the Controls of a ribbon control in the tree-view collection form; the Add button
	/// offers the control types the owning control allows.
	/// </summary>
	internal class OBDELIXRibbonCollectionEditor : OBDELIXCustomTreeViewCollectionEditor
	{
		public OBDELIXRibbonCollectionEditor(Type type) : base(type)
		{
		}

		protected override Type[] CreateNewItemTypes()
		{
			OBDELIXRibbonCustomControl owner = this.Context != null ? this.Context.Instance as OBDELIXRibbonCustomControl : null;
			if (owner != null && owner.AllowedTypes != null)
				return owner.AllowedTypes;
			return base.CreateNewItemTypes();
		}
	}
}
