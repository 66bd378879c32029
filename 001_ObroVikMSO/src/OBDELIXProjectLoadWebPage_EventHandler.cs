using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXProjectAppEvents.LoadWebPage; the handler may change the page to load.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXProjectLoadWebPage_EventHandler(object sender, OBDELIXProjectLoadWebPageEventArgs e);
}
