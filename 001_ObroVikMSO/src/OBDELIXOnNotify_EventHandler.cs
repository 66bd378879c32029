using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    ///Handles all the OBDELIXOlStoreConnection events.
    ///</summary>
    [ComVisible(false)]
    public delegate void OBDELIXOnNotify_EventHandler(object sender, EventArgs e);
}
