using System;
using System.ComponentModel;

namespace ObroVik.MSO
{
	/// <summary>
	/// Edits the Controls of a ribbon control in the tree-view collection form; the Add button
	/// offers the control types the owning control allows.
	/// </summary>
	internal class OBDELIXRibbonCollectionEditor : OBDELIXCustomTreeViewCollectionEditor
	{
		protected override Type[] GetItemTypes(ITypeDescriptorContext context)
		{
			OBDELIXRibbonCustomControl owner = context.Instance as OBDELIXRibbonCustomControl;
			if (owner != null && owner.AllowedTypes != null)
				return owner.AllowedTypes;
			return base.GetItemTypes(context);
		}
	}
}
