using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for OBDELIXOutlookAppEvents.ExplorerBeforeFolderSwitch.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXOlExplorerBeforeFolderSwitchEventArgs : System.EventArgs
    {
        private object explorer;
        private object newFolder;
        private bool cancel;

        internal OBDELIXOlExplorerBeforeFolderSwitchEventArgs(object explorer, object newFolder, bool cancel)
        {
            this.explorer = explorer;
            this.newFolder = newFolder;
            this.cancel = cancel;
        }

        /// <summary>
        /// Gets the explorer.
        /// </summary>
        public object Explorer
        {
            get { return this.explorer; }
        }

        /// <summary>
        /// Gets the folder about to be shown.
        /// </summary>
        public object NewFolder
        {
            get { return this.newFolder; }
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
