using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for OBDELIXOutlookAppEvents.ExplorerBeforeItemPaste.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXOlExplorerBeforeItemPasteEventArgs : System.EventArgs
    {
        private object clipboardContent;
        private object folder;
        private bool cancel;

        internal OBDELIXOlExplorerBeforeItemPasteEventArgs(object clipboardContent, object folder, bool cancel)
        {
            this.clipboardContent = clipboardContent;
            this.folder = folder;
            this.cancel = cancel;
        }

        /// <summary>
        /// Gets what is about to be pasted.
        /// </summary>
        public object ClipboardContent
        {
            get { return this.clipboardContent; }
        }

        /// <summary>
        /// Gets the target folder.
        /// </summary>
        public object Folder
        {
            get { return this.folder; }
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
