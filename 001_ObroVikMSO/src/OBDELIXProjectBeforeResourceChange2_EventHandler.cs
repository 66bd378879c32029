using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXProjectAppEvents.ProjectBeforeResourceChange2.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXProjectBeforeResourceChange2_EventHandler(object sender, object resource, OBDELIXField field, object newVal, object info);
}
