using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for the events raised before an option or folder page is added.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXOptionPageAddEventArgs : System.EventArgs
    {
        private OBDELIXOlFolderPage page;
        private bool cancel;

        internal OBDELIXOptionPageAddEventArgs(OBDELIXOlFolderPage page, bool cancel)
        {
            this.page = page;
            this.cancel = cancel;
        }

        /// <summary>
        /// Gets the page about to be added.
        /// </summary>
        public OBDELIXOlFolderPage Page
        {
            get { return this.page; }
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
