using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXProjectAppEvents.WindowViewChange.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXProjectWindowViewChange_EventHandler(object sender, object window, object prevView, object newView, bool success);
}
