using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles a repurposed built-in command; setting e.Cancel keeps the built-in action from running.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXRibbonCommand_EventHandler(object sender, IRibbonControl control, bool pressed, OBDELIXCancelEventArgs e);
}
