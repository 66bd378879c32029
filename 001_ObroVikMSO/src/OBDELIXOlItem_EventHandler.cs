using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles an Outlook event that concerns one item.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlItem_EventHandler(object sender, object item);
}
