using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles the Excel events raised before a double-click or right-click on a sheet; the handler may cancel the default action.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXExcelBeforeAction_EventHandler(object sender, OBDELIXExcelBeforeActionEventArgs e);
}
