using System;
using System.ComponentModel;

namespace ObroVik.MSO
{
	/// <summary>
	/// Edits the controls of a command bar in the tree-view collection form; the Add button offers
	/// the command bar control types.
	/// </summary>
	internal class OBDELIXCommandBarCollectionEditor : OBDELIXCustomTreeViewCollectionEditor
	{
		protected override Type[] GetItemTypes(ITypeDescriptorContext context)
		{
			return new Type[] { typeof(OBDELIXCommandBarButton), typeof(OBDELIXCommandBarPopup),
				typeof(OBDELIXCommandBarEdit), typeof(OBDELIXCommandBarComboBox),
				typeof(OBDELIXCommandBarDropDownList), typeof(OBDELIXCommandBarAdvancedControl) };
		}
	}
}
