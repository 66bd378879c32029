using System;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	/// <summary>
	/// A row of an OBDELIXListView; it comes with one sub-item per column, so SubItems[i] exists
	/// for every column i.
	/// </summary>
	internal class OBDELIXListViewItem : ListViewItem
	{
		public OBDELIXListViewItem(string text, int columns) : base(text)
		{
			for (int i = 1; i < columns; i++)
				this.SubItems.Add(string.Empty);
		}
	}
}
