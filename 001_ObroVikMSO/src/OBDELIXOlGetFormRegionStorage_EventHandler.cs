using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXOutlookAppEvents.OnGetFormRegionStorage; the handler returns the storage in e.Region.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlGetFormRegionStorage_EventHandler(object sender, OBDELIXOlGetFormRegionStorageEventArgs e);
}
