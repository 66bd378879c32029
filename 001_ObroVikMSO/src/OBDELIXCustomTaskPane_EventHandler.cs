using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles the dock position and visibility changes of a custom task pane instance.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXCustomTaskPane_EventHandler(object sender, CustomTaskPane customTaskPaneInst);
}
