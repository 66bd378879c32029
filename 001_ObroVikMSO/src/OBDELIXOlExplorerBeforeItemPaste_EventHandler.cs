using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXOutlookAppEvents.ExplorerBeforeItemPaste.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlExplorerBeforeItemPaste_EventHandler(object sender, OBDELIXOlExplorerBeforeItemPasteEventArgs e);
}
