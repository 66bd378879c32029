using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Size of a ribbon control; the values are the host's (getSize_Callback returns them).
    /// </summary>
    [ComVisible(false)]
    public enum OBDELIXRibbonXControlSize
    {
        Regular = 0,
        Large = 1
    }
}
