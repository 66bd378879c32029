using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for OBDELIXOutlookAppEvents.BeforeFolderSharingDialog.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXOlBeforeFolderSharingDialogEventArgs : System.EventArgs
    {
        private object folderToShare;
        private bool cancel;

        internal OBDELIXOlBeforeFolderSharingDialogEventArgs(object folderToShare, bool cancel)
        {
            this.folderToShare = folderToShare;
            this.cancel = cancel;
        }

        /// <summary>
        /// Gets the folder about to be shared.
        /// </summary>
        public object FolderToShare
        {
            get { return this.folderToShare; }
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
