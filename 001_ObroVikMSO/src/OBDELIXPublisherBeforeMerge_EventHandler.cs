using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXPublisherAppEvents.MailMergeBeforeMerge; the handler may cancel the merge.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXPublisherBeforeMerge_EventHandler(object sender, OBDELIXPublisherBeforeMergeEventArgs e);
}
