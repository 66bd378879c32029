using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Handles the Excel events that pass a sheet or workbook with the object they concern (a range, a hyperlink, a pivot table, a new sheet).
    /// </summary>
    [ComVisible(false)]
    public delegate void OBDELIXExcelTarget_EventHandler(object sender, object hostObj, object target);
}
