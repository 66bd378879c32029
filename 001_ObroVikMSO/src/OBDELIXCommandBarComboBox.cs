/*
 * Combo box control of a command bar; its only own code names the Office control type it is
 * created as.
 */
using System;
using System.ComponentModel;

namespace ObroVik.MSO
{
	/// <summary>A combo box control of a command bar.</summary>
	[ToolboxItem(false), DesignTimeVisible(false), Designer(typeof(OBDELIXCommandBarComboBoxDesigner))]
	public class OBDELIXCommandBarComboBox : OBDELIXCustomCommandBarComboBox
	{
		public OBDELIXCommandBarComboBox() {}

		public OBDELIXCommandBarComboBox(IContainer container) : base(container) {}

		/// <summary>
		/// Non-null, so the bar's ReconnectControls finds this control by tag rather than by Id.
		/// </summary>
		protected override object GetSupportedTypeControl()
		{
			return MsoControlType.msoControlComboBox;
		}
	}
}
