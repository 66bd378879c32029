using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXExcelAppEvents.WorkbookAfterXmlImport.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXExcelAfterXmlImport_EventHandler(object sender, object workbook, object map, bool isRefresh, ADXxlXmlImportResult result);
}
