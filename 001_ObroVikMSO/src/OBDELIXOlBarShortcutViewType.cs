using System;

namespace ObroVik.MSO
{
	/// <summary>How the shortcuts of an Outlook bar group are shown.</summary>
	public enum OBDELIXOlBarShortcutViewType
	{
		obdelixOlLargeIcon = 0, obdelixOlSmallIcon = 1
	}
}
