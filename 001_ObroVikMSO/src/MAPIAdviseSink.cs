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
			// The notifications are only posted to the window, not handled here, so no work runs
			// on MAPI's thread. The notification array pointer is passed on as it stands, and its
			// lifetime after the call returns is set by MAPI, not by this code.
			Win32.PostMessage(this.handle, 2024u, new System.IntPtr(cNotif), lpNotifications);
			return 0;
		}
	}
}
