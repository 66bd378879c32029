using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXProjectAppEvents.ProjectBeforeSave2.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXProjectBeforeSave2_EventHandler(object sender, object project, bool saveAsUi, object info);
}
