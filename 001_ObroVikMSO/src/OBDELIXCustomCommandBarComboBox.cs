using System;
using System.ComponentModel;

namespace ObroVik.MSO
{
	/// <summary>
	/// The base of the edit box, combo box and drop-down list controls: a host combo box control
	/// (ICommandBarComboBox) of the type the subclass names.
	/// </summary>
	public abstract class OBDELIXCustomCommandBarComboBox : OBDELIXCommandBarControl
	{
		public OBDELIXCustomCommandBarComboBox() {}

		public OBDELIXCustomCommandBarComboBox(IContainer container) : base(container) {}

		protected override void Connect(object control)
		{
			base.Connect(control as ICommandBarComboBox);
		}
	}
}
