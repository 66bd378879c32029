using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXOutlookAppEvents.OnBeforeFormRegionShow.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlBeforeFormRegionShow_EventHandler(object sender, object formRegion);
}
