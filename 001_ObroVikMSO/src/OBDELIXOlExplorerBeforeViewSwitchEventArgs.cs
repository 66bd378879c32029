using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for OBDELIXOutlookAppEvents.ExplorerBeforeViewSwitch.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXOlExplorerBeforeViewSwitchEventArgs : System.EventArgs
    {
        private object explorer;
        private object newView;
        private bool cancel;

        internal OBDELIXOlExplorerBeforeViewSwitchEventArgs(object explorer, object newView, bool cancel)
        {
            this.explorer = explorer;
            this.newView = newView;
            this.cancel = cancel;
        }

        /// <summary>
        /// Gets the explorer.
        /// </summary>
        public object Explorer
        {
            get { return this.explorer; }
        }

        /// <summary>
        /// Gets the view about to be shown.
        /// </summary>
        public object NewView
        {
            get { return this.newView; }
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
