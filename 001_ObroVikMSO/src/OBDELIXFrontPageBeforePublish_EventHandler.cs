using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXFrontPageAppEvents.OnBeforeWebPublish; the handler may cancel the publish.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXFrontPageBeforePublish_EventHandler(object sender, OBDELIXFrontPageBeforePublishEventArgs e);
}
