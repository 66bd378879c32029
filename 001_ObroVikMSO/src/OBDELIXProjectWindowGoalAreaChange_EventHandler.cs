using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXProjectAppEvents.WindowGoalAreaChange.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXProjectWindowGoalAreaChange_EventHandler(object sender, object window, int goalArea);
}
