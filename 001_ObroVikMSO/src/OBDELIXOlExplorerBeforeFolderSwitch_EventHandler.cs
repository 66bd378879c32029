using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXOutlookAppEvents.ExplorerBeforeFolderSwitch.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlExplorerBeforeFolderSwitch_EventHandler(object sender, OBDELIXOlExplorerBeforeFolderSwitchEventArgs e);
}
