using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles the PowerPoint slide show navigation events.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXPowerPointSlideShow_EventHandler(object sender, object slideShowWindow);
}
