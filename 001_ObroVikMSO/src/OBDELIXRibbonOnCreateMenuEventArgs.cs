using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Passed to a menu's DoCreateMenu. For a dynamic menu (getContent_Callback) Dynamic is true
    /// and the menu writes its markup to XmlContent; when the module builds the static markup
    /// there is no control and Dynamic is false.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXRibbonOnCreateMenuEventArgs : EventArgs
    {
        private IRibbonControl control = null;
        private bool dynamic = false;
        private string xmlContent = string.Empty;

        public OBDELIXRibbonOnCreateMenuEventArgs()
        {
        }

        public OBDELIXRibbonOnCreateMenuEventArgs(IRibbonControl control, bool dynamic)
        {
            this.control = control;
            this.dynamic = dynamic;
        }

        public IRibbonControl Control
        {
            get { return this.control; }
        }

        public bool Dynamic
        {
            get { return this.dynamic; }
        }

        public string XmlContent
        {
            get { return this.xmlContent; }
            set { this.xmlContent = value; }
        }
    }
}
