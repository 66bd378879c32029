using System;

namespace ObroVik.MSO
{
	/// <summary>
	/// Event arguments whose handler may cancel the action the event announces.
	/// </summary>
	public class OBDELIXCancelEventArgs : EventArgs
	{
		private bool cancel = false;

		public OBDELIXCancelEventArgs() {}

		public bool Cancel
		{
			get { return cancel; }
			set { cancel = value; }
		}
	}
}
