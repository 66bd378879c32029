using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXVisioAppEvents.MarkerEvent.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXVisioMarker_EventHandler(object sender, object app, long sequenceNum, string contextString);
}
