using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles the Outlook reminder events.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlReminder_EventHandler(object sender, object reminder);
}
