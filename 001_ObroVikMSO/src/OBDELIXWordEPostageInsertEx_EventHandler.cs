using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXWordAppEvents.EPostageInsertEx; the handler may cancel the insertion.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXWordEPostageInsertEx_EventHandler(object sender, OBDELIXWordEPostageInsertExEventArgs e);
}
