using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXProjectAppEvents.WorkpaneDisplayChange.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXProjectWorkpaneDisplayChange_EventHandler(object sender, bool displayState);
}
