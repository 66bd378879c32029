using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXPowerPointAppEvents.SlideShowNextClick.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXPowerPointSlideShowNextClick_EventHandler(object sender, object slideShowWindow, object effect);
}
