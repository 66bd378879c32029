using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXProjectAppEvents.ProjectBeforeTaskChange2.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXProjectBeforeTaskChange2_EventHandler(object sender, object task, OBDELIXField field, object newVal, object info);
}
