using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXOutlookAppEvents.NamespaceBeforeOptionPageAdd: a page about to be added to a folder's Properties dialog.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlNamespaceBeforeOptionPageAdd_EventHandler(object sender, object folder, OBDELIXOptionPageAddEventArgs e);
}
