/*
 * Asks the host for an edit box control; apart from that type constant, all behavior comes from
 * the combo box base.
 */
using System;
using System.ComponentModel;

namespace ObroVik.MSO
{
	/// <summary>An edit box control of a command bar.</summary>
	[ToolboxItem(false), DesignTimeVisible(false), Designer(typeof(OBDELIXCommandBarEditDesigner))]
	public class OBDELIXCommandBarEdit : OBDELIXCustomCommandBarComboBox
	{
		public OBDELIXCommandBarEdit() {}

		public OBDELIXCommandBarEdit(IContainer container) : base(container) {}

		protected override object GetSupportedTypeControl()
		{
			return MsoControlType.msoControlEdit;
		}
	}
}
