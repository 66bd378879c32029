using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles a host event that concerns one host object (a document, a window, a selection, a search).
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXHostActiveObject_EventHandler(object sender, object hostObj);
}
