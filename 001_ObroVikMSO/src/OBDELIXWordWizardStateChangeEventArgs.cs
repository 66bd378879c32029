using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for OBDELIXWordAppEvents.MailMergeWizardStateChange.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXWordWizardStateChangeEventArgs : System.EventArgs
    {
        private object document;
        private int fromState;
        private int toState;
        private bool handled;

        internal OBDELIXWordWizardStateChangeEventArgs(object document, int fromState, int toState, bool handled)
        {
            this.document = document;
            this.fromState = fromState;
            this.toState = toState;
            this.handled = handled;
        }

        /// <summary>
        /// Gets the document.
        /// </summary>
        public object Document
        {
            get { return this.document; }
        }

        /// <summary>
        /// Gets or sets the step the wizard leaves; Word reads it back.
        /// </summary>
        public int FromState
        {
            get { return this.fromState; }
            set { this.fromState = value; }
        }

        /// <summary>
        /// Gets or sets the step the wizard goes to; Word reads it back.
        /// </summary>
        public int ToState
        {
            get { return this.toState; }
            set { this.toState = value; }
        }

        /// <summary>
        /// Gets or sets whether the add-in handled the change; Word reads it back.
        /// </summary>
        public bool Handled
        {
            get { return this.handled; }
            set { this.handled = value; }
        }
    }
}
