using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles the Project events raised when a task, resource or assignment is added: the project and the new one's ID.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXProjectNew_EventHandler(object sender, object project, int id);
}
