using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXOutlookAppEvents.ExplorerBeforeViewSwitch.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlExplorerBeforeViewSwitch_EventHandler(object sender, OBDELIXOlExplorerBeforeViewSwitchEventArgs e);
}
