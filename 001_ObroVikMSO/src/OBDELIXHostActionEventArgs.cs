using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for the host window actions that can be cancelled.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXHostActionEventArgs : System.EventArgs
    {
        private bool cancel;

        internal OBDELIXHostActionEventArgs(bool cancel)
        {
            this.cancel = cancel;
        }

        /// <summary>
        /// Gets or sets whether to cancel the action; the host reads it after the handlers return.
        /// </summary>
        public bool Cancel
        {
            get { return this.cancel; }
            set { this.cancel = value; }
        }
    }
}
