using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Raised by GetCustomUI before the markup goes to the host: a handler may replace Xml.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXRibbonBeforeLoadEventArgs : EventArgs
    {
        private string ribbonID;
        private string xml;

        public OBDELIXRibbonBeforeLoadEventArgs(string ribbonID, string xml)
        {
            this.ribbonID = ribbonID;
            this.xml = xml;
        }

        public string RibbonID
        {
            get { return this.ribbonID; }
        }

        public string Xml
        {
            get { return this.xml; }
            set { this.xml = value; }
        }
    }
}
