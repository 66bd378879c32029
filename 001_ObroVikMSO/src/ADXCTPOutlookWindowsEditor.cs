using System;

namespace ObroVik.MSO
{
	/// <summary>
	/// Picks the Outlook windows (explorers, inspectors) of a task pane from a check list.
	/// </summary>
	internal class ADXCTPOutlookWindowsEditor : OBDELIXFlagsEditor
	{
		public ADXCTPOutlookWindowsEditor() : base(typeof(ADXCTPOutlookWindow))
		{
		}
	}
}
