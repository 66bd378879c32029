using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles a host event raised before a document is saved; the handler may cancel the save.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXHostBeforeSave_EventHandler(object sender, OBDELIXHostBeforeSaveEventArgs e);
}
