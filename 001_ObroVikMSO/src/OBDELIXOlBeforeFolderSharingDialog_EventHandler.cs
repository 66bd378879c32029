using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXOutlookAppEvents.BeforeFolderSharingDialog.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlBeforeFolderSharingDialog_EventHandler(object sender, OBDELIXOlBeforeFolderSharingDialogEventArgs e);
}
