/*
 * A fixed modal dialog with a checked list and OK and Cancel buttons. The caller fills and reads
 * the list through ChkBox and takes the outcome from the ShowDialog result.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	/// <summary>
	/// The dialog of the module designer's events verb: one check box per host's events component.
	/// </summary>
	internal class OBDELIXEventsForm : Form
	{
		private CheckedListBox chkBox;
		private Button buttonOK;
		private Button buttonCancel;

		public OBDELIXEventsForm()
		{
			this.chkBox = new CheckedListBox();
			this.buttonOK = new Button();
			this.buttonCancel = new Button();
			this.SuspendLayout();
			this.chkBox.SetBounds(12, 12, 270, 200);
			// A single click toggles the check instead of first only selecting the item.
			this.chkBox.CheckOnClick = true;
			this.buttonOK.SetBounds(126, 222, 75, 23);
			this.buttonOK.Text = "OK";
			// DialogResult on each button closes the modal form with that result, so no click
			// handlers are needed; AcceptButton and CancelButton bind Enter and Esc to them.
			this.buttonOK.DialogResult = DialogResult.OK;
			this.buttonCancel.SetBounds(207, 222, 75, 23);
			this.buttonCancel.Text = "Cancel";
			this.buttonCancel.DialogResult = DialogResult.Cancel;
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new Size(294, 257);
			this.Controls.AddRange(new Control[] { this.chkBox, this.buttonOK, this.buttonCancel });
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.ShowInTaskbar = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "Application Events";
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Exposes the list control itself, so the items and check states the caller sets are the
		/// ones the dialog shows.
		/// </summary>
		public CheckedListBox ChkBox
		{
			get { return this.chkBox; }
		}
	}
}
