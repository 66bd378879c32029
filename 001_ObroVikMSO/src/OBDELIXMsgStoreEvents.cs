using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO {
  /// <summary>
  /// Defines events that might occur for a <see cref="OBDELIXOlFolderKind.olStore">OBDELIXOlFolderKind.olStore</see> or
  /// a <see cref="OBDELIXOlFolderKind.olOutlookPublicFolder">OBDELIXOlFolderKind.olOutlookPublicFolder</see>
  /// folder.
  /// Specified in the <c>Flags</c> property of the associated
  /// <see cref="OBDELIXOlStoreConnection">OBDELIXOlStoreConnection</see> object.
  /// To specify multiple events, use the logical <c>OR</c> operator with the constants.
  /// </summary>
	[Flags]
	[ComVisible(false)]
	public enum OBDELIXMsgStoreEvents
	{
		/// <summary><c>0x0</c>, specifies unknown events type.</summary>
		mseUnknown           = 0x00000000,
		/// <summary><c>0x1</c>, a message store on which the notification was set up has become inaccessible.
		/// Outlook does not offer a subscription method for this event.</summary>
		mseCriticalError     = 0x00000001,
		/// <summary><c>0x2</c>, used only with selected MAPI calls to indicate the message store in which the
		/// search criteria was set. If the <c>ExtendedEvents</c> property is set to <c>mseExtended</c>,
		/// information supplied in the
		/// <see cref="OBDELIXOlStoreConnection.OnNotifyExtended">OBDELIXOlStoreConnection.OnNotifyExtended</see> event
		/// flags data-type identifies the table that is notifying. </summary>
		mseExtended          = 0x00000002,
		/// <summary><c>0x4</c>, new mail has been delivered to the store's Inbox.</summary>
		mseNewMail           = 0x00000004,
		/// <summary><c>0x8</c>, a new message or folder was created.</summary>
		mseObjectCreated     = 0x00000008,
		/// <summary><c>0x10</c>, a message or folder has been copied to another folder.</summary>
		mseObjectCopied      = 0x00000010,
		/// <summary><c>0x20</c>, a message or folder has been deleted from another folder.</summary>
		mseObjectDeleted     = 0x00000020,
		/// <summary><c>0x40</c>, a message has been changed.</summary>
		mseObjectModified    = 0x00000040,
		/// <summary><c>0x80</c>, a message has been moved from one folder to another.
		/// Folders are not moved; the <c>ulObjType</c> member of the MAPI notification structure will
		/// always be <c>MAPI_MESSAGE</c>.
		/// </summary>
		mseObjectMoved       = 0x00000080,
		/// <summary><c>0x100</c>, a requested search has completed.</summary>
		mseSearchComplete    = 0x00000100
	}
}
