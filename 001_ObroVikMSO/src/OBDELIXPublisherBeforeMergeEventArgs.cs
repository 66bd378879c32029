using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for OBDELIXPublisherAppEvents.MailMergeBeforeMerge.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXPublisherBeforeMergeEventArgs : System.EventArgs
    {
        private object document;
        private long startRecord;
        private long endRecord;
        private bool cancel;

        internal OBDELIXPublisherBeforeMergeEventArgs(object document, long startRecord, long endRecord, bool cancel)
        {
            this.document = document;
            this.startRecord = startRecord;
            this.endRecord = endRecord;
            this.cancel = cancel;
        }

        /// <summary>
        /// Gets the publication.
        /// </summary>
        public object Document
        {
            get { return this.document; }
        }

        /// <summary>
        /// Gets the first record to merge.
        /// </summary>
        public long StartRecord
        {
            get { return this.startRecord; }
        }

        /// <summary>
        /// Gets the last record to merge.
        /// </summary>
        public long EndRecord
        {
            get { return this.endRecord; }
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
