using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Direction in which a ribbon box lays out its controls (boxStyle).
    /// </summary>
    [ComVisible(false)]
    public enum OBDELIXRibbonXBoxStyle
    {
        Horizontal,
        Vertical
    }
}
