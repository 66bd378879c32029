using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// How the user may move a custom task pane; the values are the host's
    /// (CustomTaskPane.DockPositionRestrict).
    /// </summary>
    [ComVisible(false)]
    public enum ADXCTPDockPositionRestrict
    {
        ctpDockPositionRestrictNone = 0,
        ctpDockPositionRestrictNoChange = 1,
        ctpDockPositionRestrictNoHorizontal = 2,
        ctpDockPositionRestrictNoVertical = 3
    }
}
