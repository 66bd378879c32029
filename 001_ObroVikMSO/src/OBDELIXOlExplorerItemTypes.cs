using System;

namespace ObroVik.MSO
{
	/// <summary>Folder item types an explorer bar or folder page applies to, one flag per Outlook DefaultItemType 0-7.</summary>
	[Flags]
	public enum OBDELIXOlExplorerItemTypes
	{
		olMailItem = 1, olAppointmentItem = 2, olContactItem = 4, olTaskItem = 8,
		olJournalItem = 16, olNoteItem = 32, olPostItem = 64, olDistributionListItem = 128
	}
}
