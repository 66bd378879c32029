using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	/// <summary>
	/// Lists the MSForms controls of the module's document that match the edited control's type,
	/// as the module's designer finds them.
	/// </summary>
	internal class ADXMSFormsControlNameEditor : OBDELIXListEditor
	{
		protected override void Fill(ITypeDescriptorContext context, IServiceProvider provider, ListBox listBox)
		{
			MSFormsDesigner designer = GetRootDesigner(provider) as MSFormsDesigner;
			if (designer != null)
				designer.ScanMSFormsControls(listBox, context.Instance as ADXMSFormsControl);
		}
	}
}
