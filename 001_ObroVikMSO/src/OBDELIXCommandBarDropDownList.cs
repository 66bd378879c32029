/*
 * Asks the host for a drop-down list control; the combo box base does the rest, and only the
 * reported type constant differs.
 */
using System;
using System.ComponentModel;

namespace ObroVik.MSO
{
	/// <summary>A drop-down list control of a command bar.</summary>
	[ToolboxItem(false), DesignTimeVisible(false), Designer(typeof(OBDELIXCommandBarDropDownListDesigner))]
	public class OBDELIXCommandBarDropDownList : OBDELIXCustomCommandBarComboBox
	{
		public OBDELIXCommandBarDropDownList() {}

		public OBDELIXCommandBarDropDownList(IContainer container) : base(container) {}

		protected override object GetSupportedTypeControl()
		{
			return MsoControlType.msoControlDropdown;
		}
	}
}
