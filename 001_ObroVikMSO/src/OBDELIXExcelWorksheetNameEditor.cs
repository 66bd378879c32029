using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	/// <summary>
	/// Lists the worksheets of the module's workbook (its Document property), as the Excel module
	/// designer reads them.
	/// </summary>
	internal class OBDELIXExcelWorksheetNameEditor : OBDELIXListEditor
	{
		protected override void Fill(ITypeDescriptorContext context, IServiceProvider provider, ListBox listBox)
		{
			MSFormsExcelDesigner designer = GetRootDesigner(provider) as MSFormsExcelDesigner;
			PropertyDescriptor document = TypeDescriptor.GetProperties(context.Instance)["Document"];
			if (designer != null && document != null)
				designer.ScanWorksheets(listBox, Convert.ToString(document.GetValue(context.Instance)));
		}
	}
}
