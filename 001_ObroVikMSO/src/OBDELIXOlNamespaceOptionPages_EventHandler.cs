using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXOutlookAppEvents.NamespaceOptionPagesAdd: the pages of a folder's Properties dialog.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlNamespaceOptionPages_EventHandler(object sender, object pages, object folder);
}
