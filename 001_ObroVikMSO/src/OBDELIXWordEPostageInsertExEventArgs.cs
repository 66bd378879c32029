using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for OBDELIXWordAppEvents.EPostageInsertEx.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXWordEPostageInsertExEventArgs : System.EventArgs
    {
        private object document;
        private int deliveryAddrStart;
        private int deliveryAddrEnd;
        private int returnAddrStart;
        private int returnAddrEnd;
        private int width;
        private int height;
        private string printerName;
        private string paperFeed;
        private bool print;
        private bool cancel;

        internal OBDELIXWordEPostageInsertExEventArgs(object document, int deliveryAddrStart, int deliveryAddrEnd, int returnAddrStart, int returnAddrEnd, int width, int height, string printerName, string paperFeed, bool print, bool cancel)
        {
            this.document = document;
            this.deliveryAddrStart = deliveryAddrStart;
            this.deliveryAddrEnd = deliveryAddrEnd;
            this.returnAddrStart = returnAddrStart;
            this.returnAddrEnd = returnAddrEnd;
            this.width = width;
            this.height = height;
            this.printerName = printerName;
            this.paperFeed = paperFeed;
            this.print = print;
            this.cancel = cancel;
        }

        /// <summary>
        /// Gets the document.
        /// </summary>
        public object Document
        {
            get { return this.document; }
        }

        /// <summary>
        /// Gets where the delivery address starts.
        /// </summary>
        public int DeliveryAddrStart
        {
            get { return this.deliveryAddrStart; }
        }

        /// <summary>
        /// Gets where the delivery address ends.
        /// </summary>
        public int DeliveryAddrEnd
        {
            get { return this.deliveryAddrEnd; }
        }

        /// <summary>
        /// Gets where the return address starts.
        /// </summary>
        public int ReturnAddrStart
        {
            get { return this.returnAddrStart; }
        }

        /// <summary>
        /// Gets where the return address ends.
        /// </summary>
        public int ReturnAddrEnd
        {
            get { return this.returnAddrEnd; }
        }

        /// <summary>
        /// Gets the envelope width.
        /// </summary>
        public int Width
        {
            get { return this.width; }
        }

        /// <summary>
        /// Gets the envelope height.
        /// </summary>
        public int Height
        {
            get { return this.height; }
        }

        /// <summary>
        /// Gets the printer.
        /// </summary>
        public string PrinterName
        {
            get { return this.printerName; }
        }

        /// <summary>
        /// Gets the paper feed.
        /// </summary>
        public string PaperFeed
        {
            get { return this.paperFeed; }
        }

        /// <summary>
        /// Gets whether the envelope is printed.
        /// </summary>
        public bool Print
        {
            get { return this.print; }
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
