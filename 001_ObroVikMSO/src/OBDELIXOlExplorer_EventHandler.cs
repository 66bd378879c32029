using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles the Outlook explorer events.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlExplorer_EventHandler(object sender, object explorer);
}
