using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles the FrontPage events raised after a web is published or a page is saved, with whether it succeeded.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXFrontPageAfterAction_EventHandler(object sender, object hostObj, bool success);
}
