/*
 * Wraps a details-view ListView with a hidden ComboBox child that serves as an in-place cell
 * editor. OnMouseUp opens the editor over a clicked cell whose column is an OBDELIXListViewColumn
 * of ComboBox type and fills it with "Default" plus each distinct non-empty value in that column.
 * Enter, losing focus or committing a pick writes the editor's text to the cell, and Escape hides
 * it without writing. The nested Items collection adds rows with one sub-item per column, which
 * the column lookup relies on.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	/// <summary>
	/// A details list view whose cells in a ComboBox column are edited in place: a click on such a
	/// cell shows a combo box with the values of that column (and "Default"), and the chosen or
	/// typed text goes back to the cell.
	/// </summary>
	internal class OBDELIXListView : ListView
	{
		/// <summary>
		/// Items.Add(text) gives an OBDELIXListViewItem with a sub-item for every column.
		/// </summary>
		public class OBDELIXListViewItemCollection
		{
			private OBDELIXListView owner;

			internal OBDELIXListViewItemCollection(OBDELIXListView owner)
			{
				this.owner = owner;
			}

			public OBDELIXListViewItem Add(string text)
			{
				// The row gets a sub-item for each column that exists now, so columns must be
				// added before rows; a row added earlier has no sub-items for columns added later.
				OBDELIXListViewItem item = new OBDELIXListViewItem(text, this.owner.Columns.Count);
				this.owner.BaseItems.Add(item);
				return item;
			}

			public int Count
			{
				get { return this.owner.BaseItems.Count; }
			}

			public OBDELIXListViewItem this[int index]
			{
				get { return (OBDELIXListViewItem)this.owner.BaseItems[index]; }
			}
		}

		private OBDELIXListViewItemCollection items;
		private ComboBox editor;
		private ListViewItem.ListViewSubItem editedCell = null;

		public OBDELIXListView()
		{
			this.items = new OBDELIXListViewItemCollection(this);
			this.View = View.Details;
			this.FullRowSelect = true;
			this.GridLines = true;
			this.HeaderStyle = ColumnHeaderStyle.Nonclickable;
			this.editor = new ComboBox();
			this.editor.Visible = false;
			this.editor.Leave += new EventHandler(this.EditorLeave);
			this.editor.SelectionChangeCommitted += new EventHandler(this.EditorLeave);
			this.editor.KeyDown += new KeyEventHandler(this.EditorKeyDown);
			this.Controls.Add(this.editor);
		}

		public new OBDELIXListViewItemCollection Items
		{
			get { return this.items; }
		}

		internal ListView.ListViewItemCollection BaseItems
		{
			get { return base.Items; }
		}

		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp(e);
			ListViewHitTestInfo hit = this.HitTest(e.X, e.Y);
			if (hit.Item == null || hit.SubItem == null)
				return;
			// The clicked cell's position among its row's sub-items also serves as the column
			// index, which holds because each row has one sub-item per column.
			int column = hit.Item.SubItems.IndexOf(hit.SubItem);
			OBDELIXListViewColumn header = this.Columns[column] as OBDELIXListViewColumn;
			if (header == null || header.ActivatedEmbeddedType != OBDELIXListViewActivatedEmbeddedTypes.ComboBox)
				return;
			this.editor.Items.Clear();
			this.editor.Items.Add("Default");
			for (int i = 0; i < base.Items.Count; i++)
			{
				string value = base.Items[i].SubItems[column].Text;
				// Empty cells are skipped and Contains drops repeats, so a column holding "A", "",
				// "A", "B" lists Default, A, B.
				if (value != string.Empty && !this.editor.Items.Contains(value))
					this.editor.Items.Add(value);
			}
			this.editedCell = hit.SubItem;
			this.editor.Bounds = hit.SubItem.Bounds;
			this.editor.Text = hit.SubItem.Text;
			this.editor.Visible = true;
			this.editor.Focus();
		}

		private void EditorKeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Enter)
				this.EditorLeave(sender, EventArgs.Empty);
			else if (e.KeyCode == Keys.Escape)
			{
				this.editedCell = null;
				this.editor.Visible = false;
			}
		}

		private void EditorLeave(object sender, EventArgs e)
		{
			if (this.editedCell != null)
			{
				// A picked item takes priority over typed text; with nothing picked, the typed
				// text is written as it is.
				this.editedCell.Text = this.editor.SelectedItem != null ? this.editor.SelectedItem.ToString() : this.editor.Text;
				this.editedCell = null;
			}
			this.editor.Visible = false;
		}
	}
}
