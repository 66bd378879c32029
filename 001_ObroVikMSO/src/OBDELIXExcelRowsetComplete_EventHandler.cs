using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles OBDELIXExcelAppEvents.WorkbookRowsetComplete.
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXExcelRowsetComplete_EventHandler(object sender, object workbook, string description, string sheet, bool success);
}
