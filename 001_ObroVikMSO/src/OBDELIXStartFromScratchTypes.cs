using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO {
  /// <summary>
  /// Flags that specify Outlook and Office item types. 
  /// Used in the <see cref="OBDELIXRibbonMenu.StartFromScratch">OBDELIXRibbonMenu.StartFromScratch</see> field.
  /// </summary>
	[Flags] 
	[ComVisible(false)]
	public enum OBDELIXStartFromScratchTypes : long
	{
		/// <summary><c>0x0</c>, no item types.</summary>
		sstNone = 0x0L,
		/// <summary><c>0x1</c>, a Mail message opened for reading.</summary>
		sstMailRead = 0x1L,
		/// <summary><c>0x2</c>, an unsent Mail message.</summary>
		sstMailCompose = 0x2L,
		/// <summary><c>0x4</c>, a Meeting request received.</summary>
		sstMeetingRequestRead = 0x4L,
		/// <summary><c>0x8</c>, a Meeting request to be sent.</summary>
		sstMeetingRequestSend = 0x8L,
		/// <summary><c>0x10</c>, an Appointment.</summary>
		sstAppointment = 0x10L,
		/// <summary><c>0x20</c>, a Contact</summary>
		sstContact = 0x20L,
		/// <summary><c>0x40</c>, a Journal.</summary>
		sstJournal = 0x40L,
		/// <summary><c>0x80</c>, a Task.</summary>
		sstTask = 0x80L,
		/// <summary><c>0x100</c>, a Distribution list opened for reading.</summary>
		sstDistributionList = 0x100L,
		/// <summary><c>0x200</c>, a Report received.</summary>
		sstReport = 0x200L,
		/// <summary><c>0x400</c>, a Resent Mail message.</summary>
		sstResend = 0x400L,
		/// <summary><c>0x800</c>, a request received.</summary>
		sstResponseRead = 0x800L,
		/// <summary><c>0x1000</c>, a request to be sent (response).</summary>
		sstResponseCompose = 0x1000L,
		/// <summary><c>0x2000</c>, a counterproposal received.</summary>
		sstResponseCounterPropose = 0x2000L,
		/// <summary><c>0x4000</c>, an RSS item at form-launch time.</summary>
		sstRSS = 0x4000L,
		/// <summary><c>0x8000</c>, a received Post.</summary>
		sstPostRead = 0x8000L,
		/// <summary><c>0x10000</c>, an unsent Post.</summary>
		sstPostCompose = 0x10000L,
		/// <summary><c>0x20000</c>, a received sharing message.</summary>
		sstSharingRead = 0x20000L,
		/// <summary><c>0x40000</c>, a sharing message to be sent.</summary>
		sstSharingCompose = 0x40000L,
		/// <summary><c>0x80000</c>, an Excel document</summary>
		sstExcel = 0x80000L,
		/// <summary><c>0x100000</c>, a Word document</summary>
		sstWord = 0x100000L,
		/// <summary><c>0x200000</c>, an Access object</summary>
		sstAccess = 0x200000L,
		/// <summary><c>0x400000</c>, a PowerPoint object</summary>
		sstPowerPoint = 0x400000L
	}
}
