using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXWordAppEvents.XMLSelectionChange.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXWordXMLSelectionChange_EventHandler(object sender, object selection, object oldXMLNode, object newXMLNode, long reason);
}
