/*
 * Draws a two-pixel etched separator from two panels docked to the top, a dark one above a light
 * one, and forces that height on every resize.
 */
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;

namespace RalteRel.ELinkProvider.Forms
{
	internal class HorizontalLine : System.Windows.Forms.UserControl
	{
		private Panel panTop;
		private Panel panBottom;
		private Container components = null;

		public HorizontalLine() { InitializeComponent(); }

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)  if (components != null)   components.Dispose();
			base.Dispose(disposing);
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.panTop = new System.Windows.Forms.Panel();
			this.panBottom = new System.Windows.Forms.Panel();
			this.SuspendLayout();
			// 
			// panTop
			// 
			this.panTop.BackColor = System.Drawing.SystemColors.ControlDark;
			this.panTop.Dock = System.Windows.Forms.DockStyle.Top;
			this.panTop.Location = new System.Drawing.Point(0, 0);
			this.panTop.Name = "panTop";
			this.panTop.Size = new System.Drawing.Size(336, 40);
			this.panTop.TabIndex = 0;
			// 
			// panBottom
			// 
			this.panBottom.BackColor = System.Drawing.SystemColors.ControlLightLight;
			this.panBottom.Dock = System.Windows.Forms.DockStyle.Top;
			this.panBottom.Location = new System.Drawing.Point(0, 40);
			this.panBottom.Name = "panBottom";
			this.panBottom.Size = new System.Drawing.Size(336, 40);
			this.panBottom.TabIndex = 1;
			// 
			// HorizontalLine
			// 
			this.Controls.Add(this.panBottom);
			this.Controls.Add(this.panTop);
			this.Name = "HorizontalLine";
			this.Size = new System.Drawing.Size(336, 208);
			this.Resize += new System.EventHandler(this.HorizontalLine_Resize);
			this.Load += new System.EventHandler(this.HorizontalLine_Load);
			this.ResumeLayout(false);

		}
		#endregion

		private void HorizontalLine_Load(object sender, System.EventArgs e)
		{

		}

		private void HorizontalLine_Resize(object sender, System.EventArgs e)
		{
			// Collapses the 40-pixel designer panels and the 208-pixel control to one pixel per
			// panel, two in all. Setting Height again here raises Resize once more, but the values
			// do not change.
			panTop.Height = 1;
			panBottom.Height = 1;
			Height = 2;
		}
	}
}
