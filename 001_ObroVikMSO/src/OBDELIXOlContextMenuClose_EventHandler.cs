using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXOutlookAppEvents.ContextMenuClose.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlContextMenuClose_EventHandler(object sender, OBDELIXOlContextMenu contextMenu);
}
