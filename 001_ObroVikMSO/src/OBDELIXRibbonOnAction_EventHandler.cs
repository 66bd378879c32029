using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles a click on a ribbon button, check box, split button or dialog box launcher.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXRibbonOnAction_EventHandler(object sender, IRibbonControl control, bool pressed);
}
