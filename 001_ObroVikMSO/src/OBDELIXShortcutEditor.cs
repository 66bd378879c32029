using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace ObroVik.MSO
{
	/// <summary>
	/// Takes a shortcut by its keys: pressing a key combination in the drop-down writes it as
	/// "Ctrl+Shift+Alt+X", with the key's name as the keyboard hook reads it ("Ctrl+D1" for the
	/// digit 1; Escape keeps the old value, Delete clears it).
	/// </summary>
	internal class OBDELIXShortcutEditor : UITypeEditor
	{
		internal static string KeysToText(Keys keyData)
		{
			Keys key = keyData & Keys.KeyCode;
			if (key == Keys.ControlKey || key == Keys.ShiftKey || key == Keys.Menu || key == Keys.None)
				return string.Empty;
			string text = string.Empty;
			if ((keyData & Keys.Control) == Keys.Control) text += "Ctrl+";
			if ((keyData & Keys.Shift) == Keys.Shift) text += "Shift+";
			if ((keyData & Keys.Alt) == Keys.Alt) text += "Alt+";
			return text + key.ToString();
		}

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			if (provider == null)
				return value;
			IWindowsFormsEditorService edSvc = provider.GetService(typeof(IWindowsFormsEditorService)) as IWindowsFormsEditorService;
			if (edSvc == null)
				return value;
			string result = Convert.ToString(value);
			bool cancelled = false;
			TextBox box = new TextBox();
			box.ReadOnly = true;
			box.Text = result;
			box.KeyDown += delegate(object sender, KeyEventArgs e)
			{
				e.SuppressKeyPress = true;
				if (e.KeyCode == Keys.Enter && e.Modifiers == Keys.None)
					edSvc.CloseDropDown();
				else if (e.KeyCode == Keys.Escape && e.Modifiers == Keys.None)
				{
					cancelled = true;
					edSvc.CloseDropDown();
				}
				else if ((e.KeyCode == Keys.Delete || e.KeyCode == Keys.Back) && e.Modifiers == Keys.None)
					box.Text = string.Empty;
				else if (KeysToText(e.KeyData) != string.Empty)
					box.Text = KeysToText(e.KeyData);
			};
			edSvc.DropDownControl(box);
			if (!cancelled)
				result = box.Text;
			box.Dispose();
			return result;
		}

		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.DropDown;
		}
	}
}
