using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// The Outlook windows a custom task pane is added to (ADXCTPOutlookWindowsConvertor reads it
    /// as an int).
    /// </summary>
    [Flags, ComVisible(false)]
    public enum ADXCTPOutlookWindow
    {
        olNone = 0,
        olExplorers = 1,
        olInspectors = 2
    }
}
