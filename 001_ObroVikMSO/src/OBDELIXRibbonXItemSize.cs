using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Size of the items of a ribbon menu (itemSize "normal" or "large").
    /// </summary>
    [ComVisible(false)]
    public enum OBDELIXRibbonXItemSize
    {
        Normal,
        Large
    }
}
