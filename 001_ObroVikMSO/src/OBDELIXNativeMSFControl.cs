using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	/// <summary>
	/// The kind of MSForms control an ADXMSFormsControl stands for (ControlType).
	/// </summary>
	[ComVisible(false)]
	public enum OBDELIXNativeMSFControl
	{
		CheckBox,
		ComboBox,
		CommandButton,
		Image,
		Label,
		ListBox,
		OptionButton,
		ScrollBar,
		SpinButton,
		TextBox,
		ToggleButton
	}
}
