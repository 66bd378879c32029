using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXOutlookAppEvents.BeforeReminderShow; the handler may keep the Reminders window closed.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlBeforeReminderShow_EventHandler(object sender, OBDELIXCancelEventArgs e);
}
