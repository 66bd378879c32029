using System;

namespace ObroVik.MSO
{
	/// <summary>The LoadBehavior registry value Office reads for a COM add-in.</summary>
	[Flags]
	public enum OBDELIXLoadBehavior
	{
		lbNotConnected = 0, lbConnected = 1, lbLoadAtStartup = 2, lbLoadOnDemand = 8, lbLoadAtNextStartupOnly = 16
	}
}
