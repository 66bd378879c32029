using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXOlPropertyPage.Dirty; the handler tells through e.Dirty whether the page has changes to apply.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXDirty_EventHandler(object sender, OBDELIXDirtyEventArgs e);
}
