using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for the Excel events raised before an XML import or export.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXExcelBeforeXmlEventArgs : System.EventArgs
    {
        private object workbook;
        private object map;
        private string url;
        private bool isRefresh;
        private bool cancel;

        internal OBDELIXExcelBeforeXmlEventArgs(object workbook, object map, string url, bool isRefresh, bool cancel)
        {
            this.workbook = workbook;
            this.map = map;
            this.url = url;
            this.isRefresh = isRefresh;
            this.cancel = cancel;
        }

        /// <summary>
        /// Gets the workbook.
        /// </summary>
        public object Workbook
        {
            get { return this.workbook; }
        }

        /// <summary>
        /// Gets the XML map.
        /// </summary>
        public object Map
        {
            get { return this.map; }
        }

        /// <summary>
        /// Gets the location of the XML data.
        /// </summary>
        public string Url
        {
            get { return this.url; }
        }

        /// <summary>
        /// Gets whether an import refreshes an existing connection; false for an export.
        /// </summary>
        public bool IsRefresh
        {
            get { return this.isRefresh; }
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
