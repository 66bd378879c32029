using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO {
  /// <summary>
  /// Flags that specify Outlook item types. 
  /// Used in the <see cref="OBDELIXRibbonMenu.OutlookItemTypes">OBDELIXRibbonMenu.OutlookItemTypes</see> field.
  /// </summary>
	[Flags]
	[ComVisible(false)]
	public enum OBDELIXOlRibbonItemTypes : long
	{
		/// <summary><c>0x0</c>, no item types.</summary>
		olrUnknown = 0x0L,
		/// <summary><c>0x1</c>, a mail message opened for reading.</summary>
		olrMailRead = 0x1L,
		/// <summary><c>0x2</c>, an unsent mail message.</summary>
		olrMailCompose = 0x2L,
		/// <summary><c>0x4</c>, a meeting request received.</summary>
		olrMeetingRequestRead = 0x4L,
		/// <summary><c>0x8</c>, a meeting request to be sent.</summary>
		olrMeetingRequestSend = 0x8L,
		/// <summary><c>0x10</c>, an appointment.</summary>
		olrAppointment = 0x10L,
		/// <summary><c>0x20</c>, a Contact</summary>
		olrContact = 0x20L,
		/// <summary><c>0x40</c>, a Journal.</summary>
		olrJournal = 0x40L,
		/// <summary><c>0x80</c>, a task.</summary>
		olrTask = 0x80L,
		/// <summary><c>0x100</c>, a distribution list.</summary>
		olrDistributionList = 0x100,
		/// <summary><c>0x200</c>, a report received.</summary>
		olrReport = 0x200,
		/// <summary><c>0x400</c>, a resent message.</summary>
		olrResend = 0x400L,
		/// <summary><c>0x800</c>, a request received.</summary>
		olrResponseRead = 0x800L,
		/// <summary><c>0x1000</c>, a request to be sent (response).</summary>
		olrResponseCompose = 0x1000L,
		/// <summary><c>0x2000</c>, a counterproposal received.</summary>
		olrResponseCounterPropose = 0x2000L,
		/// <summary><c>0x4000</c>, an RSS item at form-launch time.</summary>
		olrRSS = 0x4000L,
		/// <summary><c>0x8000</c>, a received post</summary>
		olrPostRead = 0x8000L,
		/// <summary><c>0x10000</c>, an unsent post.</summary>
		olrPostCompose = 0x10000L,
		/// <summary><c>0x20000</c>, a received sharing message.</summary>
		olrSharingRead = 0x20000L,
		/// <summary><c>0x40000</c>, a sharing message to be sent.</summary>	
		olrSharingCompose = 0x40000L
	}
}
