using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles a committed change of the text in a ribbon combo box or edit box.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXRibbonOnActionChange_EventHandler(object sender, IRibbonControl control, string text);
}
