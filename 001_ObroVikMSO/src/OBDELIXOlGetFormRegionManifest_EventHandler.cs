using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXOutlookAppEvents.OnGetFormRegionManifest; the handler returns the manifest in e.Manifest.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlGetFormRegionManifest_EventHandler(object sender, OBDELIXOlGetFormRegionManifestEventArgs e);
}
