using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for the <see cref="OBDELIXAddinModule.OnBeforeTaskPaneAdd">OBDELIXAddinModule.OnBeforeTaskPaneAdd</see>.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXTaskPaneAddEventArgs : System.EventArgs
    {
        private bool cancel;
        private OBDELIXTaskPane pane;

        /// <summary>
        /// The raiser supplies the initial Cancel value; handlers may change Cancel, but the pane
        /// stays fixed for the event's lifetime.
        /// </summary>
        internal OBDELIXTaskPaneAddEventArgs(OBDELIXTaskPane pane, bool cancel)
        {
            this.cancel = cancel;
            this.pane = pane;
        }

        /// <summary>
        /// Gets or sets a value indicating whether to cancel the task pane addition.
        /// </summary>
        public bool Cancel
        {
            get { return this.cancel; }
            // The raiser reads this after the handlers return.
            set { this.cancel = value; }
        }

        /// <summary>
        /// Gets the instance of the task pane being added.
        /// </summary>
        public OBDELIXTaskPane Pane
        {
            get { return this.pane; }
        }
    }

}
