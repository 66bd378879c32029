using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXVisioAppEvents.ExitScope.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXVisioExitScope_EventHandler(object sender, object app, long scopeID, string description, bool errOrCancelled);
}
