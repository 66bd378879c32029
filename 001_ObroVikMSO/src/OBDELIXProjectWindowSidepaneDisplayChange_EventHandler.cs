using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXProjectAppEvents.WindowSidepaneDisplayChange.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXProjectWindowSidepaneDisplayChange_EventHandler(object sender, object window, bool close);
}
