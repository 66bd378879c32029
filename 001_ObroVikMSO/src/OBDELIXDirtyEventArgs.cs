using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for OBDELIXOlPropertyPage.Dirty.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXDirtyEventArgs : System.EventArgs
    {
        private bool dirty = false;

        internal OBDELIXDirtyEventArgs()
        {
        }

        /// <summary>
        /// Gets or sets whether the page has changes to apply; false until a handler sets it.
        /// </summary>
        public bool Dirty
        {
            get { return this.dirty; }
            set { this.dirty = value; }
        }
    }
}
