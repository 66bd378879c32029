using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXOutlookAppEvents.BeforeOptionPageAdd; the handler may keep the page out of the Options dialog.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlBeforeOptionPageAdd_EventHandler(object sender, OBDELIXOptionPageAddEventArgs e);
}
