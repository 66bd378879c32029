using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles a host event that concerns a window and the object shown in it.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXHostWindow_EventHandler(object sender, object hostObj, object window);
}
