/*
 * Shows a drop-down of database aliases fetched from an ELinkConnection, optionally narrowed to
 * aliases that contain a root-directory string. The owner sets Connection, and optionally
 * RootDirectory, before calling PopulateAliasList, which throws if no connection is set. When the
 * filter is active and matches something, a bold "More..." item is appended. Picking it turns on
 * show-all, refills the list with every alias and reopens it. Assigning Connection again turns
 * show-all back off.
 */
using System;
using System.Globalization;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using RalteRel.Shared;

namespace RalteRel.ELinkProvider.Forms
{
	internal class AliasSelector : System.Windows.Forms.UserControl
	{
		private ComboBox comAliasList;

		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private Container components = null;
		/// <summary>
		/// Set once the user picks "More..."; while true, the root-directory filter is skipped.
		/// Only the Connection setter clears it.
		/// </summary>
		private bool _showAll;
		private ELinkConnection _connection;
		private string _rootDirectory;

		public AliasSelector() { InitializeComponent(); }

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
			this.comAliasList = new System.Windows.Forms.ComboBox();
			this.SuspendLayout();
			// 
			// comAliasList
			// 
			this.comAliasList.Dock = System.Windows.Forms.DockStyle.Top;
			this.comAliasList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable;
			this.comAliasList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comAliasList.Location = new System.Drawing.Point(0, 0);
			this.comAliasList.Name = "comAliasList";
			this.comAliasList.Size = new System.Drawing.Size(352, 21);
			this.comAliasList.TabIndex = 0;
			this.comAliasList.DrawItem += new System.Windows.Forms.DrawItemEventHandler(this.comAliasList_DrawItem);
			this.comAliasList.SelectedIndexChanged += new System.EventHandler(this.comAliasList_SelectedIndexChanged);
			// 
			// AliasSelector
			// 
			this.Controls.Add(this.comAliasList);
			this.Name = "AliasSelector";
			this.Size = new System.Drawing.Size(352, 48);
			this.Resize += new System.EventHandler(this.AliasSelector_Resize);
			this.Load += new System.EventHandler(this.AliasSelector_Load);
			this.ResumeLayout(false);

		}
		#endregion

		private void AliasSelector_Load(object sender, System.EventArgs e)
		{

		}

		private void AliasSelector_Resize(object sender, System.EventArgs e)
		{
			// Keeps the control one pixel taller than the docked combo box, whatever height the
			// layout asks for.
			Height = comAliasList.Height + 1;
		}

		public void PopulateAliasList()
		{
			if (_connection == null)  throw new InvalidOperationException("The connection property has not been set.");
			comAliasList.Items.Clear();
			try
			{
				String[] aliases = _connection.GetAliasList();

				foreach (String alias in aliases)
				{
					// Matching is a case-folded substring test. For example, root "sales" keeps
					// "ARCHIVE_SALES", because both sides are upper-cased before IndexOf. A null
					// root keeps every alias.
					if (_showAll) comAliasList.Items.Add(alias);
					else if (_rootDirectory == null) comAliasList.Items.Add(alias);
					else if ((alias.ToUpper(CultureInfo.CurrentCulture).IndexOf(_rootDirectory.ToUpper(CultureInfo.CurrentCulture))) > -1) comAliasList.Items.Add(alias);
				}

				// If the filter matched nothing, every alias is listed instead, with no "More..."
				// entry. "More..." is only added when a root is set and something matched.
				if (_showAll == false)
				{
					if (comAliasList.Items.Count > 0)
					{
						if (_rootDirectory != null)
							comAliasList.Items.Add("More...");
					}
					else
						foreach (String alias in aliases)
							comAliasList.Items.Add(alias);
				}
			}
			catch (System.Net.WebException we) { ErrorHandler.ShowUserError(this, we.Message); }
			catch (ELinkException ee) { ErrorHandler.ShowUserError(this, ee.Message); }
		}

		private void comAliasList_DrawItem(object sender, System.Windows.Forms.DrawItemEventArgs e)
		{
			if (e.Index > -1)
			{
				Font font = e.Font;
				Color color;

				if ((e.State & DrawItemState.Selected) == DrawItemState.Selected) color = SystemColors.HighlightText;
				else color = SystemColors.ControlText;

				e.DrawBackground();

				// The sentinel is recognised by its text alone, both here and in the selection
				// handler.
				if (comAliasList.Items[e.Index].ToString() == "More...")
				{
					font = new Font(font, FontStyle.Bold);
				}

				e.DrawBackground();
				e.DrawFocusRectangle();

				e.Graphics.DrawString(comAliasList.Items[e.Index].ToString(), font, new SolidBrush(color), e.Bounds);
			}
		}

		private void comAliasList_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Choosing the sentinel swaps in the unfiltered list; reopening the drop-down lets the
			// user pick a real alias straight away.
			if (comAliasList.SelectedItem != null && comAliasList.SelectedItem.ToString() == "More...")
			{
				_showAll = true;
				PopulateAliasList();
				comAliasList.DroppedDown = true;
			}
		}

		public ELinkConnection Connection
		{
			get { return _connection; }
			set 
			{ 
				_showAll = false;
				_connection = value;
			}
		}

		public String Alias
		{
			get { return comAliasList.Text; }
			set
			{
				// Values not already in the list are ignored, so this only takes effect after
				// PopulateAliasList has run.
				if (comAliasList.Items.Contains(value))
					comAliasList.Text = value;
			}
		}

		public String RootDirectory
		{
			get { return _rootDirectory; }
			set { _rootDirectory = value; }
		}
	}
}
