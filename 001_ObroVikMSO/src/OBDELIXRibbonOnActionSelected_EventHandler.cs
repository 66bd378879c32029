using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles the selection of an item in a ribbon drop-down or gallery.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXRibbonOnActionSelected_EventHandler(object sender, IRibbonControl control, string selectedId, int selectedIndex);
}
