using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXProjectAppEvents.WindowSidepaneTaskChange.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXProjectWindowSidepaneTaskChange_EventHandler(object sender, object window, int id, bool isGoalArea);
}
