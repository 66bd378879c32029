using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles the Outlook *ContextMenuDisplay events: the menu about to show and what it was opened on.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlContextMenu_EventHandler(object sender, object commandBar, object target);
}
