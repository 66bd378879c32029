namespace ObroVik.MSO
{
	/// <summary>
	/// Defines methods that provide notification callbacks to the implementor.
	/// </summary>
	internal class MAPIAdviseSink : IMAPIAdviseSink
	{
		private System.IntPtr handle;

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="handle">Window handle.</param>
		public MAPIAdviseSink(System.IntPtr handle)
		{
			this.handle = handle;
		}

		/// <summary>
		/// Implementing the IMAPIAdviseSink MAPI interface.
		/// </summary>
		/// <param name="cNotif">The number of notifications to be processed.</param>
		/// <param name="lpNotifications">An array of notifications.</param>
		uint IMAPIAdviseSink.OnNotify(int cNotif, System.IntPtr lpNotifications)
		{
			// The notifications are sent to the window and handled there, not here. The call waits
			// until the window has handled them, so the notification array pointer, whose lifetime
			// is set by MAPI, is still valid while the window reads it.
			Win32.SendMessage(this.handle, 2024u, new System.IntPtr(cNotif), lpNotifications);
			return 0;
		}
	}
}
