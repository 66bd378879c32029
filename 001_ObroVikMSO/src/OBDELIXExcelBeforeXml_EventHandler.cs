using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles the Excel events raised before an XML import or export; the handler may cancel it.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXExcelBeforeXml_EventHandler(object sender, OBDELIXExcelBeforeXmlEventArgs e);
}
