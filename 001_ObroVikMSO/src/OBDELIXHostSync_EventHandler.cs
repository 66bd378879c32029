using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles the Word and Excel events raised as a document is synchronized with its server copy.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXHostSync_EventHandler(object sender, object hostObj, OBDELIXSyncEventType syncEventType);
}
