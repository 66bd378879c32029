using System;

namespace ObroVik.MSO
{
	/// <summary>How the host connects the add-in; the values of Extensibility.ext_ConnectMode.</summary>
	public enum OBDELIXConnectMode
	{
		obdelix_cm_AfterStartup = 0, obdelix_cm_Startup = 1, obdelix_cm_External = 2, obdelix_cm_CommandLine = 3
	}
}
