using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles a host event raised before an action on a host object; the handler may cancel it.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXHostBeforeAction_EventHandler(object sender, OBDELIXHostBeforeActionEventArgs e);
}
