using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for OBDELIXOutlookAppEvents.OnGetFormRegionManifest.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXOlGetFormRegionManifestEventArgs : System.EventArgs
    {
        private string formRegionName;
        private int lcid;
        private string manifest = null;

        internal OBDELIXOlGetFormRegionManifestEventArgs(string formRegionName, int lcid)
        {
            this.formRegionName = formRegionName;
            this.lcid = lcid;
        }

        /// <summary>
        /// Gets the name of the form region.
        /// </summary>
        public string FormRegionName
        {
            get { return this.formRegionName; }
        }

        /// <summary>
        /// Gets the locale the host asks for.
        /// </summary>
        public int Lcid
        {
            get { return this.lcid; }
        }

        /// <summary>
        /// Gets or sets the form region manifest XML returned to the host; null when none.
        /// </summary>
        public string Manifest
        {
            get { return this.manifest; }
            set { this.manifest = value; }
        }
    }
}
