using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Passed to a menu's OnCreate handlers: the menu's Controls, which they may fill or change
    /// before the menu is written.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXRibbonCreateMenuEventArgs : EventArgs
    {
        private OBDELIXRibbonControlCollection controls;

        public OBDELIXRibbonCreateMenuEventArgs(OBDELIXRibbonControlCollection controls)
        {
            this.controls = controls;
        }

        public OBDELIXRibbonControlCollection Controls
        {
            get { return this.controls; }
        }
    }
}
