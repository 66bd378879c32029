using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXProjectAppEvents.ProjectBeforeAssignmentChange2; info is the host's EventInfo object, which carries Cancel.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXProjectBeforeAssignmentChange2_EventHandler(object sender, object assignment, OBDELIXAssignmentField field, object newVal, object info);
}
