using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.IO;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	/// <summary>
	/// Picks a document of the project in a file dialog; the file name becomes the value and stays
	/// in NewValue for the designer (which clears it). Created tells the designer that the editor
	/// made the document itself; this editor only picks existing files, so it stays false.
	/// </summary>
	internal abstract class OBDELIXFileNameEditor : UITypeEditor
	{
		private string newValue = string.Empty;
		private bool created = false;

		public string NewValue
		{
			get { return this.newValue; }
			set { this.newValue = value; }
		}

		public bool Created
		{
			get { return this.created; }
		}

		protected abstract string Filter { get; }

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			using (OpenFileDialog dialog = new OpenFileDialog())
			{
				dialog.Filter = this.Filter;
				if (dialog.ShowDialog() == DialogResult.OK)
				{
					this.newValue = Path.GetFileName(dialog.FileName);
					value = this.newValue;
				}
			}
			return value;
		}

		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}
	}
}
