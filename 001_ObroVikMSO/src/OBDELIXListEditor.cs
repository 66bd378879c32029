using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace ObroVik.MSO
{
	/// <summary>
	/// Drop-down list editor for a string property: Fill puts the choices in the list, and the
	/// picked one becomes the value and stays in NewValue, so the designer knows it came from the
	/// list (the designer clears it). Errors while filling are shown and leave the value as it is.
	/// </summary>
	internal abstract class OBDELIXListEditor : UITypeEditor
	{
		private string newValue = string.Empty;

		public string NewValue
		{
			get { return this.newValue; }
			set { this.newValue = value; }
		}

		protected abstract void Fill(ITypeDescriptorContext context, IServiceProvider provider, ListBox listBox);

		/// <summary>
		/// The designer of the root component of the design surface the edited component is on.
		/// </summary>
		protected static IDesigner GetRootDesigner(IServiceProvider provider)
		{
			IDesignerHost host = provider.GetService(typeof(IDesignerHost)) as IDesignerHost;
			if (host == null || host.RootComponent == null)
				return null;
			return host.GetDesigner(host.RootComponent);
		}

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			if (context == null || context.Instance == null || provider == null)
				return value;
			IWindowsFormsEditorService edSvc = provider.GetService(typeof(IWindowsFormsEditorService)) as IWindowsFormsEditorService;
			if (edSvc == null)
				return value;
			ListBox listBox = new ListBox();
			listBox.BorderStyle = BorderStyle.None;
			try
			{
				this.Fill(context, provider, listBox);
				if (value != null)
					listBox.SelectedItem = value.ToString();
				listBox.Click += delegate(object sender, EventArgs e) { edSvc.CloseDropDown(); };
				listBox.Height = Math.Min(Math.Max(listBox.Items.Count, 1), 15) * listBox.ItemHeight + 4;
				edSvc.DropDownControl(listBox);
				if (listBox.SelectedItem != null && listBox.SelectedItem.ToString() != Convert.ToString(value))
				{
					this.newValue = listBox.SelectedItem.ToString();
					value = this.newValue;
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, "ObroVik .NET", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			finally
			{
				listBox.Dispose();
			}
			return value;
		}

		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			if (context != null && context.Instance != null)
				return UITypeEditorEditStyle.DropDown;
			return base.GetEditStyle(context);
		}
	}
}
