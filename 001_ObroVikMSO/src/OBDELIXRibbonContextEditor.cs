/*
 * Fills the designer's drop-down list with the standard values of the edited property's type
 * converter, in the order the converter returns them.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	/// <summary>
	/// Lists the contextual tab sets the property's converter names (Host.TabSetName).
	/// </summary>
	internal class OBDELIXRibbonContextEditor : OBDELIXListEditor
	{
		protected override void Fill(ITypeDescriptorContext context, IServiceProvider provider, ListBox listBox)
		{
			TypeConverter converter = context.PropertyDescriptor != null ? context.PropertyDescriptor.Converter : null;
			// Without a converter or standard values the list stays empty, so nothing is offered.
			if (converter != null && converter.GetStandardValuesSupported(context))
			{
				foreach (object value in converter.GetStandardValues(context))
					listBox.Items.Add(value);
			}
		}
	}
}
