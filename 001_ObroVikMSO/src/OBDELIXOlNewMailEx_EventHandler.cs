using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXOutlookAppEvents.NewMailEx: the comma-separated entry IDs of the items received.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlNewMailEx_EventHandler(object sender, string entryIDCollection);
}
