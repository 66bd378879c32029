using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXVisioAppEvents.EnterScope.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXVisioEnterScope_EventHandler(object sender, object app, long scopeID, string description);
}
