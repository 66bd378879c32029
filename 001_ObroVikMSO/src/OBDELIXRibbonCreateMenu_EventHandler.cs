using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles the creation of a ribbon menu; the handler may fill e.Controls.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXRibbonCreateMenu_EventHandler(object sender, OBDELIXRibbonCreateMenuEventArgs e);
}
