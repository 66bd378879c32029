using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles the Project events that pass a project, task, resource or assignment with the host's EventInfo object.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXProjectInfo_EventHandler(object sender, object hostObj, object info);
}
