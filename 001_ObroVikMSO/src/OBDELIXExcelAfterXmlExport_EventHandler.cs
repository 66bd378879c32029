using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXExcelAppEvents.WorkbookAfterXmlExport.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXExcelAfterXmlExport_EventHandler(object sender, object workbook, object map, string url, ADXxlXmlExportResult result);
}
