using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXOutlookAppEvents.ItemSend; the handler may cancel the send.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlItemSend_EventHandler(object sender, OBDELIXOlItemSendEventArgs e);
}
