using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	/// <summary>
	/// The mouse pointer of an MSForms control (its MousePointer property, passed through as the
	/// control's own number).
	/// </summary>
	[ComVisible(false)]
	public enum ADXMSFormsMousePointer
	{
		fmpMousePointerDefault = 0
	}
}
