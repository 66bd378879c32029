/*
 * Builds a fixed-size modal dialog with one OBDELIXListView and OK and Cancel buttons; callers
 * fill and read the list through HostList, and each button's DialogResult closes the dialog and
 * reports which one was pressed.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	/// <summary>
	/// The dialog of the module designer's host configuration verb: one row per host, with the
	/// runtime version its exe.config names.
	/// </summary>
	internal class OBDELIXHostConfigForm : Form
	{
		private OBDELIXListView hostList;
		private Button buttonOK;
		private Button buttonCancel;

		public OBDELIXHostConfigForm()
		{
			this.hostList = new OBDELIXListView();
			this.buttonOK = new Button();
			this.buttonCancel = new Button();
			// SuspendLayout here and ResumeLayout(false) at the end keep the controls from being
			// laid out while their bounds are set one at a time.
			this.SuspendLayout();
			this.hostList.SetBounds(12, 12, 270, 200);
			this.buttonOK.SetBounds(126, 222, 75, 23);
			this.buttonOK.Text = "OK";
			this.buttonOK.DialogResult = DialogResult.OK;
			this.buttonCancel.SetBounds(207, 222, 75, 23);
			this.buttonCancel.Text = "Cancel";
			this.buttonCancel.DialogResult = DialogResult.Cancel;
			// These let Enter and Escape act as the OK and Cancel buttons.
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new Size(294, 257);
			this.Controls.AddRange(new Control[] { this.hostList, this.buttonOK, this.buttonCancel });
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.ShowInTaskbar = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "Host Configuration";
			this.ResumeLayout(false);
		}

		public OBDELIXListView HostList
		{
			get { return this.hostList; }
		}
	}
}
