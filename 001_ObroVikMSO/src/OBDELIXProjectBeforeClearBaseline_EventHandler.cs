using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXProjectAppEvents.ProjectBeforeClearBaseline.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXProjectBeforeClearBaseline_EventHandler(object sender, object project, bool interim, OBDELIXBaselines bl, OBDELIXSaveBaselineTo interimFrom, bool allTasks, object info);
}
