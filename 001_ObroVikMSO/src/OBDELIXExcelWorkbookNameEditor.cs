using System;

namespace ObroVik.MSO
{
	/// <summary>
	/// Picks the workbook (.xls, .xlt) of an Excel sheet module.
	/// </summary>
	internal class OBDELIXExcelWorkbookNameEditor : OBDELIXFileNameEditor
	{
		protected override string Filter
		{
			get { return "Excel Workbooks (*.xls;*.xlt)|*.xls;*.xlt"; }
		}
	}
}
