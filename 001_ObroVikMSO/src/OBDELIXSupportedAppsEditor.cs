using System;

namespace ObroVik.MSO
{
	/// <summary>
	/// Picks the host applications (SupportedApps) from a check list.
	/// </summary>
	internal class OBDELIXSupportedAppsEditor : OBDELIXFlagsEditor
	{
		public OBDELIXSupportedAppsEditor() : base(typeof(OBDELIXOfficeHostApp))
		{
		}
	}
}
