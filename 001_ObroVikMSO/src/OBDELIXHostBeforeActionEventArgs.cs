using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for a host event raised before an action on a host object.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXHostBeforeActionEventArgs : System.EventArgs
    {
        private object hostObj;
        private bool cancel;

        internal OBDELIXHostBeforeActionEventArgs(object hostObj, bool cancel)
        {
            this.hostObj = hostObj;
            this.cancel = cancel;
        }

        /// <summary>
        /// Gets the host object the action concerns (null where the host passes none).
        /// </summary>
        public object HostObj
        {
            get { return this.hostObj; }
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
