// Stand-in for the Infragistics UI library (commercial, served by no registry): the editor
// controls the repository uses, built on the Windows Forms controls they resemble. Only the
// members called.
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
	/// <summary>A check box that shows an Appearance.</summary>
	public class UltraCheckEditor : CheckBox
	{
		public new Appearance Appearance;

		/// <summary>The back colour the designer keeps beside BackColor.</summary>
		public Color BackColorInternal
		{
			get { return BackColor; }
			set { BackColor = value; }
		}

		protected override void OnCreateControl()
		{
			if (Appearance != null)
				Appearance.ApplyTo(this);
			base.OnCreateControl();
		}
	}

	public delegate void EditorButtonEventHandler(object sender, EditorButtonEventArgs e);

	public class EditorButtonEventArgs : EventArgs
	{
		private EditorButton _button;

		public EditorButtonEventArgs(EditorButton button) { _button = button; }

		public EditorButton Button
		{
			get { return _button; }
		}
	}

	/// <summary>A button shown inside an UltraTextEditor.</summary>
	public class EditorButton
	{
		internal Button Control = new Button();

		public EditorButton()
		{
			Control.Dock = DockStyle.Left;
			Control.Width = 24;
			Control.Click += new EventHandler(Control_Click);
		}

		public event EditorButtonEventHandler Click;

		public string Text
		{
			get { return Control.Text; }
			set { Control.Text = value; }
		}

		private void Control_Click(object sender, EventArgs e)
		{
			if (Click != null)
				Click(Control.Parent, new EditorButtonEventArgs(this));
		}
	}

	/// <summary>The buttons on one side of an UltraTextEditor.</summary>
	public class EditorButtonsCollection : CollectionBase
	{
		private Control _editor;

		internal EditorButtonsCollection(Control editor) { _editor = editor; }

		public int Add(EditorButton button)
		{
			_editor.Controls.Add(button.Control);
			button.Control.BringToFront();
			return List.Add(button);
		}
	}

	/// <summary>A text box with buttons at its left.</summary>
	public class UltraTextEditor : UserControl
	{
		private TextBox _textBox = new TextBox();
		private EditorButtonsCollection _buttonsLeft;

		public UltraTextEditor()
		{
			_textBox.Dock = DockStyle.Fill;
			Controls.Add(_textBox);
			_buttonsLeft = new EditorButtonsCollection(this);
		}

		public EditorButtonsCollection ButtonsLeft
		{
			get { return _buttonsLeft; }
		}

		public bool ReadOnly
		{
			get { return _textBox.ReadOnly; }
			set { _textBox.ReadOnly = value; }
		}

		public override string Text
		{
			get { return _textBox.Text; }
			set { _textBox.Text = value; }
		}
	}
}
