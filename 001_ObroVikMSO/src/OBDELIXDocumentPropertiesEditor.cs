using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	/// <summary>
	/// Lists the custom document properties of the module's document (its Document property), as
	/// the module's designer reads them.
	/// </summary>
	internal class OBDELIXDocumentPropertiesEditor : OBDELIXListEditor
	{
		protected override void Fill(ITypeDescriptorContext context, IServiceProvider provider, ListBox listBox)
		{
			MSFormsDesigner designer = GetRootDesigner(provider) as MSFormsDesigner;
			PropertyDescriptor document = TypeDescriptor.GetProperties(context.Instance)["Document"];
			if (designer != null && document != null)
				designer.ScanProperties(listBox, Convert.ToString(document.GetValue(context.Instance)), new ArrayList());
		}
	}
}
