using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXProjectAppEvents.ApplicationBeforeClose; info is the host's EventInfo object.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXProjectBeforeClose_EventHandler(object sender, object info);
}
