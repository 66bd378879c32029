using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles a host window action that can be cancelled (maximize, minimize, move, size, copy, cut).
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXHostAction_EventHandler(object sender, OBDELIXHostActionEventArgs e);
}
