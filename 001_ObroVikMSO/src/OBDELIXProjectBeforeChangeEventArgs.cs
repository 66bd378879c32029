using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for OBDELIXProjectAppEvents.ProjectBeforeTaskChange and ProjectBeforeResourceChange.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXProjectBeforeChangeEventArgs : System.EventArgs
    {
        private object hostObj;
        private OBDELIXField field;
        private object newValue;
        private bool cancel;

        internal OBDELIXProjectBeforeChangeEventArgs(object hostObj, OBDELIXField field, object newValue, bool cancel)
        {
            this.hostObj = hostObj;
            this.field = field;
            this.newValue = newValue;
            this.cancel = cancel;
        }

        /// <summary>
        /// Gets the task or resource.
        /// </summary>
        public object HostObj
        {
            get { return this.hostObj; }
        }

        /// <summary>
        /// Gets the field about to change.
        /// </summary>
        public OBDELIXField Field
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
