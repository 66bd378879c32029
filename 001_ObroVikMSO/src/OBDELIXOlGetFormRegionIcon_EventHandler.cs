using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXOutlookAppEvents.OnGetFormRegionIcon; the handler returns the icon in e.IconObj.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlGetFormRegionIcon_EventHandler(object sender, OBDELIXOlGetFormRegionIconEventArgs e);
}
