using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXPowerPointAppEvents.PresentationSync.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXPowerPointPresentationSync_EventHandler(object sender, object presentation, object syncEventType);
}
