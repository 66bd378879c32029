using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for OBDELIXOutlookAppEvents.ItemSend.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXOlItemSendEventArgs : System.EventArgs
    {
        private object item;
        private bool cancel;

        internal OBDELIXOlItemSendEventArgs(object item, bool cancel)
        {
            this.item = item;
            this.cancel = cancel;
        }

        /// <summary>
        /// Gets the item being sent.
        /// </summary>
        public object Item
        {
            get { return this.item; }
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
