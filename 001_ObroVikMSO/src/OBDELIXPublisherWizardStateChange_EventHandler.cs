using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXPublisherAppEvents.MailMergeWizardStateChange.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXPublisherWizardStateChange_EventHandler(object sender, object document, int fromState);
}
