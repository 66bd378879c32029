using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for a host event raised before a document is saved.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXHostBeforeSaveEventArgs : System.EventArgs
    {
        private object hostObj;
        private bool saveAsUI;
        private bool cancel;

        internal OBDELIXHostBeforeSaveEventArgs(object hostObj, bool saveAsUI, bool cancel)
        {
            this.hostObj = hostObj;
            this.saveAsUI = saveAsUI;
            this.cancel = cancel;
        }

        /// <summary>
        /// Gets the document about to be saved (null where the host passes none).
        /// </summary>
        public object HostObj
        {
            get { return this.hostObj; }
        }

        /// <summary>
        /// Gets or sets whether the Save As dialog is shown; hosts that pass it by reference read it back.
        /// </summary>
        public bool SaveAsUI
        {
            get { return this.saveAsUI; }
            set { this.saveAsUI = value; }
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
