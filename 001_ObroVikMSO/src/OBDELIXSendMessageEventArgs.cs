using System;

namespace ObroVik.MSO
{
	/// <summary>
	/// A message above WM_USER that reached the module's message window (see SendMessage).
	/// </summary>
	public class OBDELIXSendMessageEventArgs : EventArgs
	{
		private int message;
		private IntPtr wParam;
		private IntPtr lParam;

		public OBDELIXSendMessageEventArgs(int message, IntPtr wParam, IntPtr lParam)
		{
			this.message = message;
			this.wParam = wParam;
			this.lParam = lParam;
		}

		public int Message { get { return message; } }
		public IntPtr WParam { get { return wParam; } }
		public IntPtr LParam { get { return lParam; } }
	}
}
