using System;

namespace ObroVik.MSO
{
	/// <summary>Item classes an inspector bar applies to (long-based: the designer converter unboxes a long).</summary>
	[Flags]
	public enum OBDELIXOlInspectorItemTypes : long
	{
		olUnknown = 0, olRecipient = 1, olAppointment = 2, olMeetingRequest = 4, olMeetingCancellation = 8,
		olMeetingResponseNegative = 16, olMeetingResponsePositive = 32, olMeetingResponseTentative = 64,
		olContact = 128, olJournal = 256, olMail = 512, olPost = 1024, olTask = 2048, olTaskRequest = 4096,
		olTaskRequestUpdate = 8192, olTaskRequestAccept = 16384, olTaskRequestDecline = 32768,
		olDistributionList = 65536, olReport = 131072
	}
}
