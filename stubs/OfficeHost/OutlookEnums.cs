// Office stand-in host: the Outlook enumerations that the add-ins and the stand-in use, with
// Outlook's values.
namespace Microsoft.Office.Interop.Outlook
{
	public enum OlDefaultFolders
	{
		olFolderDeletedItems = 3,
		olFolderOutbox = 4,
		olFolderSentMail = 5,
		olFolderInbox = 6,
		olFolderContacts = 10,
		olFolderDrafts = 16
	}

	/// <summary>
	/// Outlook's OlItemType also has appointment, task, note, post and journal items, which this
	/// enum lacks.
	/// </summary>
	public enum OlItemType
	{
		olMailItem = 0,
		olContactItem = 2,
		olDistributionListItem = 7
	}

	public enum OlObjectClass
	{
		olApplication = 0,
		olNamespace = 1,
		olFolder = 2,
		olRecipient = 4,
		olAttachment = 5,
		olAddressEntry = 8,
		olItems = 16,
		olRecipients = 17,
		olAttachments = 18,
		olFolders = 15,
		olAddressEntries = 21,
		olExplorer = 34,
		olInspector = 35,
		olContact = 40,
		olDistributionList = 69,
		olMail = 43,
		olExplorers = 60,
		olInspectors = 61,
		olSelection = 74
	}

	public enum OlBodyFormat
	{
		olFormatUnspecified = 0,
		olFormatPlain = 1,
		olFormatHTML = 2,
		olFormatRichText = 3
	}

	public enum OlAttachmentType
	{
		olByValue = 1,
		olByReference = 4,
		olEmbeddeditem = 5,
		olOLE = 6
	}

	public enum OlEditorType
	{
		olEditorText = 1,
		olEditorHTML = 2,
		olEditorRTF = 3,
		olEditorWord = 4
	}

	public enum OlMailRecipientType
	{
		olOriginator = 0,
		olTo = 1,
		olCC = 2,
		olBCC = 3
	}

	public enum OlInspectorClose
	{
		olSave = 0,
		olDiscard = 1,
		olPromptForSave = 2
	}
}
