using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Provides data for OBDELIXOutlookAppEvents.OnGetFormRegionIcon.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXOlGetFormRegionIconEventArgs : System.EventArgs
    {
        private string formRegionName;
        private int lcid;
        private OBDELIXOlFormRegionIcon icon;
        private object iconObj = null;

        internal OBDELIXOlGetFormRegionIconEventArgs(string formRegionName, int lcid, OBDELIXOlFormRegionIcon icon)
        {
            this.formRegionName = formRegionName;
            this.lcid = lcid;
            this.icon = icon;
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
        /// Gets which icon the host asks for.
        /// </summary>
        public OBDELIXOlFormRegionIcon Icon
        {
            get { return this.icon; }
        }

        /// <summary>
        /// Gets or sets the icon returned to the host (an IPictureDisp or the icon's bytes); null when none.
        /// </summary>
        public object IconObj
        {
            get { return this.iconObj; }
            set { this.iconObj = value; }
        }
    }
}
