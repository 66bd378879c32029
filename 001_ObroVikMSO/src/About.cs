/*
 * Builds a fixed dialog in code with three labels (product name, the assembly's own version, and a
 * status the caller sets) and one OK button. Layout is suspended while the controls are placed and
 * added, and resumed once at the end.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	/// <summary>
	/// The About box the module designers show; Status is the licence state they read from DTTools.
	/// </summary>
	internal class About : Form
	{
		private Label labelProduct;
		private Label labelVersion;
		private Label labelStatus;
		private Button buttonOK;

		public About()
		{
			this.labelProduct = new Label();
			this.labelVersion = new Label();
			this.labelStatus = new Label();
			this.buttonOK = new Button();
			this.SuspendLayout();
			this.labelProduct.SetBounds(12, 12, 280, 20);
			this.labelProduct.Text = "ObroVik .NET";
			this.labelVersion.SetBounds(12, 36, 280, 20);
			this.labelVersion.Text = "Version " + typeof(About).Assembly.GetName().Version.ToString();
			this.labelStatus.SetBounds(12, 60, 280, 20);
			this.buttonOK.SetBounds(217, 92, 75, 23);
			this.buttonOK.Text = "OK";
			// DialogResult.OK on the button ends a modal ShowDialog with OK, and because the same
			// button is both AcceptButton and CancelButton, Enter and Esc close the box the same
			// way.
			this.buttonOK.DialogResult = DialogResult.OK;
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonOK;
			this.ClientSize = new Size(304, 127);
			this.Controls.AddRange(new Control[] { this.labelProduct, this.labelVersion, this.labelStatus, this.buttonOK });
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.ShowInTaskbar = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "About";
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Status only reads and writes the third label's text, which stays empty until a caller
		/// sets it.
		/// </summary>
		public string Status
		{
			get { return this.labelStatus.Text; }
			set { this.labelStatus.Text = value; }
		}
	}
}
