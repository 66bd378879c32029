using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles the Outlook inspector events: the inspector and the full name of the folder it was opened from.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlInspector_EventHandler(object sender, object inspector, string folderName);
}
