using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXOutlookAppEvents.PageChange; the handler may change the page to show.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlPageChange_EventHandler(object sender, OBDELIXOlPageChangeEventArgs e);
}
