using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXAccessAppEvents.CurrentObjectChanged: the name, type and state of the object now active in Access.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXAccessCurrentObjectChanged_EventHandler(object sender, string objectName, OBDELIXAcObjectType objectType, OBDELIXAcObjectState objectState);
}
