using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for OBDELIXOutlookAppEvents.PageChange.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXOlPageChangeEventArgs : System.EventArgs
    {
        private string activePageName;

        internal OBDELIXOlPageChangeEventArgs(string activePageName)
        {
            this.activePageName = activePageName;
        }

        /// <summary>
        /// Gets or sets the name of the page to show; the host shows what is left here.
        /// </summary>
        public string ActivePageName
        {
            get { return this.activePageName; }
            set { this.activePageName = value; }
        }
    }
}
