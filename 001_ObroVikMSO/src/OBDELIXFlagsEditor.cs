/*
 * Builds, once per editor, a list of the enum's single-bit values and shows them as a drop-down
 * check list. Each box starts checked when the current value shares its bit, and the checked bits
 * are ORed back into an enum value when the list closes. Zero and multi-bit members get no box, so
 * bits of the current value that no single-bit member covers are not carried into the result.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing.Design;
using System.Reflection;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace ObroVik.MSO
{
	/// <summary>
	/// Drop-down check list for a flags enum property: one box per single-bit member (the first
	/// declared name of each value); the checked boxes make the new value.
	/// </summary>
	internal abstract class OBDELIXFlagsEditor : UITypeEditor
	{
		private Type enumType;
		private ArrayList names = new ArrayList();
		private ArrayList values = new ArrayList();

		protected OBDELIXFlagsEditor(Type enumType)
		{
			this.enumType = enumType;
			foreach (FieldInfo field in enumType.GetFields(BindingFlags.Public | BindingFlags.Static))
			{
				long value = Convert.ToInt64(field.GetValue(null));
				// A power of two has exactly one bit set, so value & (value - 1) is zero: 4 & 3 ==
				// 0, but 6 & 5 == 4. Zero is excluded, and a repeated value keeps its first name.
				if (value != 0 && (value & (value - 1)) == 0 && !this.values.Contains(value))
				{
					this.names.Add(field.Name);
					this.values.Add(value);
				}
			}
		}

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			if (context == null || context.Instance == null || provider == null)
				return value;
			IWindowsFormsEditorService edSvc = provider.GetService(typeof(IWindowsFormsEditorService)) as IWindowsFormsEditorService;
			if (edSvc == null)
				return value;
			long current = value == null ? 0 : Convert.ToInt64(value);
			CheckedListBox listBox = new CheckedListBox();
			listBox.BorderStyle = BorderStyle.None;
			listBox.CheckOnClick = true;
			for (int i = 0; i < this.names.Count; i++)
				listBox.Items.Add(this.names[i], (current & (long)this.values[i]) != 0);
			// The list is as tall as its items up to 20 rows, plus 4 pixels; longer lists scroll.
			listBox.Height = Math.Min(this.names.Count, 20) * listBox.ItemHeight + 4;
			edSvc.DropDownControl(listBox);
			long result = 0;
			for (int i = 0; i < this.names.Count; i++)
				if (listBox.GetItemChecked(i))
					result |= (long)this.values[i];
			listBox.Dispose();
			return Enum.ToObject(this.enumType, result);
		}

		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			if (context != null && context.Instance != null)
				return UITypeEditorEditStyle.DropDown;
			return base.GetEditStyle(context);
		}
	}
}
