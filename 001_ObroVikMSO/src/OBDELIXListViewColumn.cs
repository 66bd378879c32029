using System;
using System.Drawing;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	/// <summary>
	/// A column of an OBDELIXListView: its cells are edited in place with the embedded editor
	/// named by ActivatedEmbeddedType.
	/// </summary>
	internal class OBDELIXListViewColumn : ColumnHeader
	{
		private OBDELIXListViewActivatedEmbeddedTypes activatedEmbeddedType = OBDELIXListViewActivatedEmbeddedTypes.None;

		public OBDELIXListViewColumn(string name)
		{
			this.Name = name;
		}

		public OBDELIXListViewActivatedEmbeddedTypes ActivatedEmbeddedType
		{
			get { return this.activatedEmbeddedType; }
			set { this.activatedEmbeddedType = value; }
		}

		/// <summary>
		/// Only the horizontal part reaches the list view (Left, Center or Right).
		/// </summary>
		public ContentAlignment TextAlignment
		{
			get
			{
				switch (this.TextAlign)
				{
					case HorizontalAlignment.Center: return ContentAlignment.MiddleCenter;
					case HorizontalAlignment.Right: return ContentAlignment.MiddleRight;
					default: return ContentAlignment.MiddleLeft;
				}
			}
			set
			{
				if (value == ContentAlignment.TopCenter || value == ContentAlignment.MiddleCenter || value == ContentAlignment.BottomCenter)
					this.TextAlign = HorizontalAlignment.Center;
				else if (value == ContentAlignment.TopRight || value == ContentAlignment.MiddleRight || value == ContentAlignment.BottomRight)
					this.TextAlign = HorizontalAlignment.Right;
				else
					this.TextAlign = HorizontalAlignment.Left;
			}
		}
	}
}
