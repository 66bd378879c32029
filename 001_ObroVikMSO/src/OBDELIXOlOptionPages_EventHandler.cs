using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXOutlookAppEvents.OptionPagesAdd: the pages of the Options dialog.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXOlOptionPages_EventHandler(object sender, object pages);
}
