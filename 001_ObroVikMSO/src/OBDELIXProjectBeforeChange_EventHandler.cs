using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXProjectAppEvents.ProjectBeforeTaskChange and ProjectBeforeResourceChange.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXProjectBeforeChange_EventHandler(object sender, OBDELIXProjectBeforeChangeEventArgs e);
}
