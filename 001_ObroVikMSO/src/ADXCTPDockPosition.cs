using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Where a custom task pane is docked; the values are the host's (CustomTaskPane.DockPosition).
    /// </summary>
    [ComVisible(false)]
    public enum ADXCTPDockPosition
    {
        ctpDockPositionLeft = 0,
        ctpDockPositionTop = 1,
        ctpDockPositionRight = 2,
        ctpDockPositionBottom = 3,
        ctpDockPositionFloating = 4
    }
}
