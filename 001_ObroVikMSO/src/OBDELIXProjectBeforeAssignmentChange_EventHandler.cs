using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXProjectAppEvents.ProjectBeforeAssignmentChange.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXProjectBeforeAssignmentChange_EventHandler(object sender, OBDELIXProjectBeforeAssignmentChangeEventArgs e);
}
