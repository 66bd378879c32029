using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for the Excel events raised before a double-click or right-click on a sheet.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXExcelBeforeActionEventArgs : System.EventArgs
    {
        private object sheet;
        private object target;
        private bool cancel;

        internal OBDELIXExcelBeforeActionEventArgs(object sheet, object target, bool cancel)
        {
            this.sheet = sheet;
            this.target = target;
            this.cancel = cancel;
        }

        /// <summary>
        /// Gets the sheet.
        /// </summary>
        public object Sheet
        {
            get { return this.sheet; }
        }

        /// <summary>
        /// Gets the range clicked.
        /// </summary>
        public object Target
        {
            get { return this.target; }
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
