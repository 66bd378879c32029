using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for OBDELIXPublisherAppEvents.MailMergeGenerateBarcode.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXPublisherGenerateBarcodeEventArgs : System.EventArgs
    {
        private object document;
        private string barCode;

        internal OBDELIXPublisherGenerateBarcodeEventArgs(object document, string barCode)
        {
            this.document = document;
            this.barCode = barCode;
        }

        /// <summary>
        /// Gets the publication.
        /// </summary>
        public object Document
        {
            get { return this.document; }
        }

        /// <summary>
        /// Gets or sets the barcode data; it starts as the host's string and goes back to the host.
        /// </summary>
        public string BarCode
        {
            get { return this.barCode; }
            set { this.barCode = value; }
        }
    }
}
