// Stand-in for the Infragistics UI library (commercial, served by no registry): the Misc controls
// the repository uses, built on the Windows Forms controls they resemble. Only the members called.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
	public enum GroupBoxViewStyle { Default, Office2003 }

	/// <summary>A button that shows an Appearance.</summary>
	public class UltraButton : Button
	{
		public Appearance Appearance;

		protected override void OnCreateControl()
		{
			if (Appearance != null)
				Appearance.ApplyTo(this);
			base.OnCreateControl();
		}
	}

	/// <summary>A group box whose caption shows an Appearance.</summary>
	public class UltraGroupBox : GroupBox, ISupportInitialize
	{
		public Appearance Appearance;
		public GroupBoxViewStyle ViewStyle;

		public void BeginInit() {}
		public void EndInit() {}

		protected override void OnCreateControl()
		{
			if (Appearance != null)
				Appearance.ApplyTo(this);
			base.OnCreateControl();
		}
	}

	/// <summary>Shows a control as a drop-down popup and raises Closed when it closes.</summary>
	public class UltraPopupControlContainer : Component
	{
		private Control _popupControl;
		private ToolStripDropDown _dropDown;

		public UltraPopupControlContainer(IContainer container)
		{
			container.Add(this);
		}

		public event EventHandler Closed;

		public Control PopupControl
		{
			get { return _popupControl; }
			set { _popupControl = value; }
		}

		/// <summary>Pops the control up at the mouse position.</summary>
		public void Show()
		{
			if (_dropDown == null)
			{
				_dropDown = new ToolStripDropDown();
				_popupControl.Visible = true;
				ToolStripControlHost host = new ToolStripControlHost(_popupControl);
				host.AutoSize = false;
				host.Size = _popupControl.Size;
				_dropDown.Items.Add(host);
				_dropDown.Closed += new ToolStripDropDownClosedEventHandler(DropDown_Closed);
			}
			_dropDown.Show(Cursor.Position);
		}

		private void DropDown_Closed(object sender, ToolStripDropDownClosedEventArgs e)
		{
			if (Closed != null)
				Closed(this, EventArgs.Empty);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && _dropDown != null)
				_dropDown.Dispose();
			base.Dispose(disposing);
		}
	}
}
