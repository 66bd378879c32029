using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles the add-in lifecycle events (AddinInitialize, AddinStartupComplete, AddinBeginShutdown, AddinFinalize).
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXEvents_EventHandler(object sender, EventArgs e);
}
