using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for OBDELIXFrontPageAppEvents.OnBeforeWebPublish.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXFrontPageBeforePublishEventArgs : System.EventArgs
    {
        private object web;
        private string destination;
        private bool cancel;

        internal OBDELIXFrontPageBeforePublishEventArgs(object web, string destination, bool cancel)
        {
            this.web = web;
            this.destination = destination;
            this.cancel = cancel;
        }

        /// <summary>
        /// Gets the web.
        /// </summary>
        public object Web
        {
            get { return this.web; }
        }

        /// <summary>
        /// Gets where the web is published to.
        /// </summary>
        public string Destination
        {
            get { return this.destination; }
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
