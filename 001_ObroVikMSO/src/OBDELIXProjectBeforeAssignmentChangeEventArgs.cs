using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for OBDELIXProjectAppEvents.ProjectBeforeAssignmentChange.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXProjectBeforeAssignmentChangeEventArgs : System.EventArgs
    {
        private object assignment;
        private OBDELIXAssignmentField field;
        private object newValue;
        private bool cancel;

        internal OBDELIXProjectBeforeAssignmentChangeEventArgs(object assignment, OBDELIXAssignmentField field, object newValue, bool cancel)
        {
            this.assignment = assignment;
            this.field = field;
            this.newValue = newValue;
            this.cancel = cancel;
        }

        /// <summary>
        /// Gets the assignment.
        /// </summary>
        public object Assignment
        {
            get { return this.assignment; }
        }

        /// <summary>
        /// Gets the field about to change.
        /// </summary>
        public OBDELIXAssignmentField Field
        {
            get { return this.field; }
        }

        /// <summary>
        /// Gets the new value.
        /// </summary>
        public object NewValue
        {
            get { return this.newValue; }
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
