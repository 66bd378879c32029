using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXWordAppEvents.MailMergeWizardStateChange.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXWordWizardStateChange_EventHandler(object sender, OBDELIXWordWizardStateChangeEventArgs e);
}
