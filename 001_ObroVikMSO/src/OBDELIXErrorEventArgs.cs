using System;

namespace ObroVik.MSO
{
	/// <summary>
	/// The error an add-in's OnError handler receives; setting Handled suppresses the error dialog.
	/// </summary>
	public class OBDELIXErrorEventArgs : EventArgs
	{
		private Exception error;
		private bool handled = false;

		public OBDELIXErrorEventArgs(Exception error)
		{
			this.error = error;
		}

		public Exception OBDELIXError
		{
			get { return error; }
		}

		public bool Handled
		{
			get { return handled; }
			set { handled = value; }
		}
	}
}
