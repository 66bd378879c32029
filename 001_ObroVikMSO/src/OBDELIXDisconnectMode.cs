using System;

namespace ObroVik.MSO
{
	/// <summary>Why the host disconnects the add-in; the values of Extensibility.ext_DisconnectMode.</summary>
	public enum OBDELIXDisconnectMode
	{
		obdelix_dm_HostShutdown = 0, obdelix_dm_UserClosed = 1
	}
}
