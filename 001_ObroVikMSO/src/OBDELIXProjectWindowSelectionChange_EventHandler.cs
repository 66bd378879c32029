using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXProjectAppEvents.WindowSelectionChange.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXProjectWindowSelectionChange_EventHandler(object sender, object window, object selection, object selType);
}
