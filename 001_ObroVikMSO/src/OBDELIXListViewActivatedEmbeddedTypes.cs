using System;

namespace ObroVik.MSO
{
	/// <summary>
	/// The editor an OBDELIXListView shows over a cell of a column when the cell is clicked.
	/// </summary>
	internal enum OBDELIXListViewActivatedEmbeddedTypes
	{
		None,
		ComboBox
	}
}
