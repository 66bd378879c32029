using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for OBDELIXProjectAppEvents.LoadWebPage.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXProjectLoadWebPageEventArgs : System.EventArgs
    {
        private object window;
        private string targetPage;

        internal OBDELIXProjectLoadWebPageEventArgs(object window, string targetPage)
        {
            this.window = window;
            this.targetPage = targetPage;
        }

        /// <summary>
        /// Gets the window.
        /// </summary>
        public object Window
        {
            get { return this.window; }
        }

        /// <summary>
        /// Gets or sets the page to load; the host loads what is left here.
        /// </summary>
        public string TargetPage
        {
            get { return this.targetPage; }
            set { this.targetPage = value; }
        }
    }
}
