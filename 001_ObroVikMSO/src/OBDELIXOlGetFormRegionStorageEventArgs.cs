using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for OBDELIXOutlookAppEvents.OnGetFormRegionStorage.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXOlGetFormRegionStorageEventArgs : System.EventArgs
    {
        private string formRegionName;
        private object item;
        private int lcid;
        private OBDELIXOlFormRegionMode formRegionMode;
        private OBDELIXOlFormRegionSize formRegionSize;
        private object region = null;

        internal OBDELIXOlGetFormRegionStorageEventArgs(string formRegionName, object item, int lcid, OBDELIXOlFormRegionMode formRegionMode, OBDELIXOlFormRegionSize formRegionSize)
        {
            this.formRegionName = formRegionName;
            this.item = item;
            this.lcid = lcid;
            this.formRegionMode = formRegionMode;
            this.formRegionSize = formRegionSize;
        }

        /// <summary>
        /// Gets the name of the form region.
        /// </summary>
        public string FormRegionName
        {
            get { return this.formRegionName; }
        }

        /// <summary>
        /// Gets the item the region is shown for.
        /// </summary>
        public object Item
        {
            get { return this.item; }
        }

        /// <summary>
        /// Gets the locale the host asks for.
        /// </summary>
        public int Lcid
        {
            get { return this.lcid; }
        }

        /// <summary>
        /// Gets the mode the region is shown in.
        /// </summary>
        public OBDELIXOlFormRegionMode FormRegionMode
        {
            get { return this.formRegionMode; }
        }

        /// <summary>
        /// Gets whether the region is separate or adjoining.
        /// </summary>
        public OBDELIXOlFormRegionSize FormRegionSize
        {
            get { return this.formRegionSize; }
        }

        /// <summary>
        /// Gets or sets the region's storage returned to the host (its layout); null when none.
        /// </summary>
        public object Region
        {
            get { return this.region; }
            set { this.region = value; }
        }
    }
}
