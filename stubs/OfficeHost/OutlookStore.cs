// Office stand-in host: Outlook's mail store, held in memory. Folders, their items and the
// items themselves (MailItem, ContactItem with recipients and attachments), with the members
// that the add-ins and the framework call, doing what Outlook does: saving, sending to Sent Items,
// copying, moving, deleting, replying and forwarding, and raising the folder's Items events and the
// item's own events through connection points.
using System;
using System.Collections;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using OfficeHost;

namespace Microsoft.Office.Interop.Outlook
{
	public class MAPIFolder
	{
		private readonly NameSpace session;
		private readonly object parent;
		private string name;
		internal readonly Folders folders;
		internal readonly Items items;

		internal MAPIFolder(NameSpace session, object parent, string name, OlItemType defaultItemType)
		{
			this.session = session;
			this.parent = parent;
			this.name = name;
			DefaultItemType = defaultItemType;
			EntryID = session.NewEntryID();
			folders = new Folders(session, this);
			items = new Items(this);
		}

		public string Name { get { return name; } set { name = value; } }
		public object Parent { get { return parent; } }
		public Folders Folders { get { return folders; } }
		public Items Items { get { return items; } }
		public OlItemType DefaultItemType { get; private set; }
		public string EntryID { get; private set; }
		public OlObjectClass Class { get { return OlObjectClass.olFolder; } }
		public NameSpace Session { get { return session; } }
		public Application Application { get { return session.Application; } }

		/// <summary>
		/// The folder's path from the store down, as \\Store\Folder\Sub.
		/// </summary>
		public string FolderPath
		{
			get
			{
				MAPIFolder up = parent as MAPIFolder;
				return (up == null ? "\\" : up.FolderPath) + "\\" + name;
			}
		}
	}

	public class Folders : IEnumerable
	{
		private readonly NameSpace session;
		private readonly object parent;
		private readonly ArrayList list = new ArrayList();

		internal Folders(NameSpace session, object parent)
		{
			this.session = session;
			this.parent = parent;
		}

		public object Parent { get { return parent; } }
		public int Count { get { return list.Count; } }
		public OlObjectClass Class { get { return OlObjectClass.olFolders; } }

		/// <summary>
		/// A folder by its position (from 1) or its name.
		/// </summary>
		public MAPIFolder Item(object Index)
		{
			MAPIFolder f = (MAPIFolder)Host.ByIndex(list, Index, o => String.Compare(((MAPIFolder)o).Name, (string)Index, true) == 0);
			if (f == null)
				throw new COMException("The operation failed. An object could not be found.", unchecked((int)0x8004010F));
			return f;
		}

		public MAPIFolder Add(string Name, object Type = null)
		{
			foreach (MAPIFolder f in list)
				if (String.Compare(f.Name, Name, true) == 0)
					throw new COMException("Cannot create the folder. A folder named " + Name + " already exists.");
			MAPIFolder up = parent as MAPIFolder;
			OlItemType type = Host.Given(Type) ? (OlItemType)Convert.ToInt32(Type) : (up != null ? up.DefaultItemType : OlItemType.olMailItem);
			MAPIFolder folder = new MAPIFolder(session, parent, Name, type);
			list.Add(folder);
			if (Host.Current.started) Host.Log("folder added: " + folder.FolderPath);
			return folder;
		}

		public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
	}

	/// <summary>
	/// The items of a folder (or a restricted view of them); raises ItemAdd, ItemChange and
	/// ItemRemove.
	/// </summary>
	public class Items : EventSource, IEnumerable
	{
		internal const string ItemsEventsIID = "00063077-0000-0000-C000-000000000046";
		private readonly MAPIFolder parent;
		internal readonly ArrayList list = new ArrayList();

		internal Items(MAPIFolder parent) : base(ItemsEventsIID)
		{
			this.parent = parent;
		}

		public MAPIFolder Parent { get { return parent; } }
		public int Count { get { lock (list) return list.Count; } }
		public OlObjectClass Class { get { return OlObjectClass.olItems; } }
		public Application Application { get { return parent.Application; } }
		public NameSpace Session { get { return parent.Session; } }

		/// <summary>
		/// An item by its position (from 1) or by its subject.
		/// </summary>
		public object Item(object Index)
		{
			object item;
			lock (list)
				item = Host.ByIndex(list, Index, o => String.Compare(((OutlookItem)o).Subject, (string)Index, true) == 0);
			if (item == null)
				throw new COMException("Array index out of bounds.", unchecked((int)0x8002000B));
			return item;
		}

		/// <summary>
		/// A new, unsaved item of the folder's kind (or the kind asked for).
		/// </summary>
		public object Add(object Type = null)
		{
			// A message class given as text, such as IPM.Note, fails the integer conversion here,
			// while Outlook's Items.Add accepts it.
			OlItemType type = Host.Given(Type) ? (OlItemType)Convert.ToInt32(Type) : parent.DefaultItemType;
			OutlookItem item = parent.Session.Application.NewItem(type);
			item.folder = parent;
			return item;
		}

		/// <summary>
		/// The items that meet a filter of conditions like [Name] = "value" or [Name] &lt;&gt; vbNullString,
		/// joined with And and Or (And binds first).
		/// </summary>
		public Items Restrict(string Filter)
		{
			Items result = new Items(parent);
			// Only bracketed property conditions joined by And and Or are read here, so an @SQL=
			// filter, which Outlook's Restrict takes, fails to parse and throws.
			string[] alternatives = Regex.Split(Filter.Trim(), @"\s+Or\s+", RegexOptions.IgnoreCase);
			lock (list)
				foreach (OutlookItem item in list)
					foreach (string alternative in alternatives)
					{
						bool all = true;
						foreach (string condition in Regex.Split(alternative, @"\s+And\s+", RegexOptions.IgnoreCase))
							all = all && Meets(item, condition.Trim());
						if (all) { result.list.Add(item); break; }
					}
			return result;
		}

		private static bool Meets(OutlookItem item, string condition)
		{
			Match m = Regex.Match(condition, "^\\[([^\\]]+)\\]\\s*(<>|<=|>=|=|<|>)\\s*(.*)$");
			if (!m.Success)
				throw new COMException("Cannot parse condition. Error at \"" + condition + "\".");
			PropertyInfo property = item.GetType().GetProperty(m.Groups[1].Value.Trim());
			// An unknown property makes the condition false here, while Outlook raises an error
			// for a property it does not know.
			if (property == null) return false;
			object actual = property.GetValue(item, null);
			string value = m.Groups[3].Value.Trim();
			if (String.Compare(value, "vbNullString", true) == 0) value = "";
			else if (value.Length > 1 && (value[0] == '"' || value[0] == '\'') && value[value.Length - 1] == value[0])
				value = value.Substring(1, value.Length - 2);
			int c;
			double a, b;
			// A date property is compared as text here, while Outlook reads the filter value as a
			// date.
			if (!(actual is string) && Double.TryParse(Convert.ToString(actual), out a) && Double.TryParse(value, out b))
				c = a.CompareTo(b);
			else
				c = String.Compare(Convert.ToString(actual), value, true);
			switch (m.Groups[2].Value)
			{
				case "=": return c == 0;
				case "<>": return c != 0;
				case "<": return c < 0;
				case ">": return c > 0;
				case "<=": return c <= 0;
				default: return c >= 0;
			}
		}

		/// <summary>
		/// Outlook caches only these properties; every property stays readable here.
		/// </summary>
		public void SetColumns(string Columns) { }

		public IEnumerator GetEnumerator() { return ((ArrayList)list.Clone()).GetEnumerator(); }

		internal void Insert(OutlookItem item)
		{
			lock (list) list.Add(item);
			Host.Log("item added to " + parent.FolderPath + ": " + item.Describe());
			Fire("ItemAdd", item);
		}

		internal void Changed(OutlookItem item)
		{
			Host.Log("item changed in " + parent.FolderPath + ": " + item.Describe());
			Fire("ItemChange", item);
		}

		internal void Take(OutlookItem item)
		{
			lock (list) list.Remove(item);
			Host.Log("item removed from " + parent.FolderPath + ": " + item.Describe());
			Fire("ItemRemove");
		}
	}

	/// <summary>
	/// What every Outlook item has: its folder, save, copy, move, delete, display, close and the
	/// item events.
	/// </summary>
	public abstract class OutlookItem : EventSource
	{
		internal const string ItemEventsIID = "0006303A-0000-0000-C000-000000000046";
		internal const string ItemEvents10IID = "0006302B-0000-0000-C000-000000000046";
		internal readonly NameSpace session;
		internal MAPIFolder folder;
		internal Inspector inspector;
		private string entryID;

		internal OutlookItem(NameSpace session, MAPIFolder folder) : base(ItemEventsIID, ItemEvents10IID)
		{
			this.session = session;
			this.folder = folder;
		}

		public virtual string Subject { get; set; }
		public string Body { get; set; }
		public bool Saved { get; internal set; }
		public abstract OlObjectClass Class { get; }
		public abstract string MessageClass { get; }
		public MAPIFolder Parent { get { return folder; } }
		public NameSpace Session { get { return session; } }
		public Application Application { get { return session.Application; } }
		public string EntryID { get { return entryID ?? ""; } }
		public virtual int Size { get { return Encoding.UTF8.GetByteCount((Subject ?? "") + (Body ?? "")); } }

		/// <summary>
		/// The item's inspector, made when first asked for and shown by Display.
		/// </summary>
		public Inspector GetInspector
		{
			get { return inspector ?? (inspector = new Inspector(session.Application, this)); }
		}

		internal bool IsStored
		{
			get { return folder != null && folder.items.list.Contains(this); }
		}

		internal bool Raise(string name, params object[] args)
		{
			object[] all = new object[args.Length + 1];
			args.CopyTo(all, 0);
			all[args.Length] = false;
			Fire(name, all);
			return (bool)all[args.Length];
		}

		public void Save()
		{
			if (Raise("Write")) return;
			Saved = true;
			if (IsStored)
				folder.items.Changed(this);
			else
			{
				if (entryID == null) entryID = session.NewEntryID();
				if (folder == null) folder = session.DefaultFolderFor(this);
				folder.items.Insert(this);
			}
		}

		public object Copy()
		{
			OutlookItem copy = (OutlookItem)MemberwiseCopy();
			copy.entryID = session.NewEntryID();
			copy.Saved = true;
			if (copy.folder == null) copy.folder = session.DefaultFolderFor(this);
			copy.folder.items.Insert(copy);
			return copy;
		}

		/// <summary>
		/// A copy with its own recipients, attachments, connection points and no inspector.
		/// </summary>
		internal abstract OutlookItem MemberwiseCopy();

		public object Move(MAPIFolder DestFldr)
		{
			if (IsStored) folder.items.Take(this);
			folder = DestFldr;
			if (entryID == null) entryID = session.NewEntryID();
			folder.items.Insert(this);
			return this;
		}

		/// <summary>
		/// Moves the item to Deleted Items, or removes it for good from there.
		/// </summary>
		public void Delete()
		{
			if (Raise("BeforeDelete", this)) return;
			MAPIFolder deleted = session.GetDefaultFolder(OlDefaultFolders.olFolderDeletedItems);
			if (IsStored) folder.items.Take(this);
			if (inspector != null) inspector.Close(OlInspectorClose.olDiscard);
			if (folder != deleted)
			{
				folder = deleted;
				deleted.items.Insert(this);
			}
			else folder = null;
		}

		public void Display(object Modal = null)
		{
			// Modal is not passed on, so the window is never modal here.
			Fire("Read");
			if (Raise("Open")) return;
			GetInspector.Display();
		}

		internal string Describe()
		{
			return Class.ToString().Substring(2) + " \"" + Subject + "\"";
		}
	}

	public class MailItem : OutlookItem
	{
		private OlBodyFormat bodyFormat = OlBodyFormat.olFormatPlain;
		private string htmlBody;
		internal readonly Recipients recipients;
		internal readonly Attachments attachments;

		internal MailItem(NameSpace session, MAPIFolder folder) : base(session, folder)
		{
			recipients = new Recipients(this);
			attachments = new Attachments(this);
			SenderName = "";
			SenderEmailAddress = "";
		}

		public override OlObjectClass Class { get { return OlObjectClass.olMail; } }
		public override string MessageClass { get { return "IPM.Note"; } }
		public Recipients Recipients { get { return recipients; } }
		public Attachments Attachments { get { return attachments; } }
		public string SenderName { get; internal set; }
		public string SenderEmailAddress { get; internal set; }
		public bool Sent { get; private set; }
		public DateTime SentOn { get; private set; }
		public DateTime ReceivedTime { get; internal set; }

		public override int Size
		{
			get
			{
				int size = base.Size + Encoding.UTF8.GetByteCount(htmlBody ?? "");
				foreach (Attachment a in attachments) size += a.Size;
				return size;
			}
		}

		public OlBodyFormat BodyFormat
		{
			get { return bodyFormat; }
			set
			{
				if (value == OlBodyFormat.olFormatHTML && bodyFormat != OlBodyFormat.olFormatHTML)
					htmlBody = null;
				bodyFormat = value;
			}
		}

		/// <summary>
		/// The HTML body; setting it makes the mail an HTML mail, and its text becomes the Body.
		/// </summary>
		public string HTMLBody
		{
			get
			{
				if (bodyFormat == OlBodyFormat.olFormatHTML && htmlBody != null) return htmlBody;
				return "<html><body>" + System.Net.WebUtility.HtmlEncode(Body ?? "").Replace("\r\n", "<br>\r\n") + "</body></html>";
			}
			set
			{
				htmlBody = value;
				bodyFormat = OlBodyFormat.olFormatHTML;
				string text = Regex.Replace(value ?? "", "<(head|style|script)[^>]*>.*?</\\1>", "", RegexOptions.IgnoreCase | RegexOptions.Singleline);
				text = Regex.Replace(text, "<br[^>]*>|</p>|</div>", "\r\n", RegexOptions.IgnoreCase);
				Body = System.Net.WebUtility.HtmlDecode(Regex.Replace(text, "<[^>]*>", "")).Trim();
			}
		}

		public string To { get { return recipients.Names(OlMailRecipientType.olTo); } set { recipients.SetNames(OlMailRecipientType.olTo, value); } }
		public string CC { get { return recipients.Names(OlMailRecipientType.olCC); } set { recipients.SetNames(OlMailRecipientType.olCC, value); } }
		public string BCC { get { return recipients.Names(OlMailRecipientType.olBCC); } set { recipients.SetNames(OlMailRecipientType.olBCC, value); } }

		internal override OutlookItem MemberwiseCopy()
		{
			MailItem copy = new MailItem(session, folder);
			CopyTo(copy);
			copy.Subject = Subject;
			foreach (Recipient r in recipients)
				copy.recipients.Add(r.Name).Type = r.Type;
			return copy;
		}

		private void CopyTo(MailItem copy)
		{
			copy.Body = Body;
			copy.bodyFormat = bodyFormat;
			copy.htmlBody = htmlBody;
			copy.SenderName = SenderName;
			copy.SenderEmailAddress = SenderEmailAddress;
			foreach (Attachment a in attachments)
				copy.attachments.Insert(a.CopyFor(copy.attachments));
		}

		/// <summary>
		/// Sends the mail: the item's Send and the application's ItemSend may cancel; then it is
		/// resolved, signed with the current user, and moved to Sent Items, and its inspector closes.
		/// </summary>
		public void Send()
		{
			if (Raise("Send")) return;
			object[] args = new object[] { this, false };
			session.Application.Fire("ItemSend", args);
			if ((bool)args[1]) return;
			if (recipients.Count == 0)
				throw new COMException("There must be at least one name or distribution list in the To, Cc, or Bcc box.");
			if (!recipients.ResolveAll())
				throw new COMException("Outlook does not recognize one or more names.");
			SenderName = session.CurrentUser.Name;
			SenderEmailAddress = session.CurrentUser.Address;
			Sent = true;
			SentOn = DateTime.Now;
			Saved = true;
			if (inspector != null) inspector.Close(OlInspectorClose.olDiscard);
			StringBuilder to = new StringBuilder();
			foreach (Recipient r in recipients)
				if (r.AddressEntry.Members == null)
					to.Append(to.Length > 0 ? "; " : "").Append(r.Address);
				else
					foreach (AddressEntry e in r.AddressEntry.Members)
						to.Append(to.Length > 0 ? "; " : "").Append(e.Address);
			Host.Log("mail sent: \"" + Subject + "\" to " + to + " (" + BodyFormat + ", " + attachments.Count + " attachment(s))");
			// The mail goes straight to Sent Items here and the item stays readable, while Outlook
			// first queues it in the Outbox and the sent item can no longer be used.
			Move(session.GetDefaultFolder(OlDefaultFolders.olFolderSentMail));
		}

		public MailItem Reply() { return Respond("Reply", "RE: ", false); }
		public MailItem ReplyAll() { return Respond("ReplyAll", "RE: ", true); }
		public MailItem Forward() { return Respond("Forward", "FW: ", false); }

		/// <summary>
		/// A new mail that answers this one, in its body format, with the original quoted below;
		/// a forward keeps the attachments and has no recipients. The item event may cancel it.
		/// </summary>
		private MailItem Respond(string action, string prefix, bool all)
		{
			MailItem response = new MailItem(session, session.GetDefaultFolder(OlDefaultFolders.olFolderDrafts));
			response.Subject = prefix + Subject;
			response.bodyFormat = bodyFormat;
			string header = "-----Original Message-----\r\nFrom: " + SenderName + "\r\nSent: " + (Sent ? SentOn : ReceivedTime) +
				"\r\nTo: " + To + "\r\nSubject: " + Subject + "\r\n\r\n";
			if (bodyFormat == OlBodyFormat.olFormatHTML)
				response.HTMLBody = "<html><body><br><hr>" + System.Net.WebUtility.HtmlEncode(header).Replace("\r\n", "<br>") +
					Regex.Replace(HTMLBody, "^.*?<body[^>]*>|</body>.*$", "", RegexOptions.IgnoreCase | RegexOptions.Singleline) + "</body></html>";
			else
				response.Body = "\r\n\r\n" + header + Body;
			if (action == "Forward")
			{
				foreach (Attachment a in attachments)
					response.attachments.Insert(a.CopyFor(response.attachments));
			}
			else
			{
				if (SenderEmailAddress != "")
					response.recipients.Add(SenderName != "" ? SenderName + " <" + SenderEmailAddress + ">" : SenderEmailAddress);
				if (all)
					foreach (Recipient r in recipients)
						if (String.Compare(r.Address, session.CurrentUser.Address, true) != 0 && r.Type != OlMailRecipientType.olBCC)
							response.recipients.Add(r.Name).Type = r.Type;
			}
			if (Raise(action, response))
				throw new COMException("The operation was cancelled.");
			Host.Log(action + " made: " + response.Describe() + " (" + response.BodyFormat + ")");
			return response;
		}
	}

	public class ContactItem : OutlookItem
	{
		internal ContactItem(NameSpace session, MAPIFolder folder) : base(session, folder)
		{
			FirstName = LastName = Email1Address = Email2Address = Email3Address = BusinessTelephoneNumber = CompanyName = "";
		}

		public override OlObjectClass Class { get { return OlObjectClass.olContact; } }
		public override string MessageClass { get { return "IPM.Contact"; } }
		public string FirstName { get; set; }
		public string LastName { get; set; }
		/// <summary>
		/// FullName can only be read here and is built from FirstName and LastName, while Outlook
		/// also lets it be set and splits it into the name parts.
		/// </summary>
		public string FullName { get { return (FirstName + " " + LastName).Trim(); } }
		public override string Subject { get { return FullName; } set { } }
		public string Email1Address { get; set; }
		public string Email2Address { get; set; }
		public string Email3Address { get; set; }
		public string BusinessTelephoneNumber { get; set; }
		public string CompanyName { get; set; }

		internal override OutlookItem MemberwiseCopy()
		{
			ContactItem copy = new ContactItem(session, folder);
			copy.Subject = Subject;
			copy.Body = Body;
			copy.FirstName = FirstName;
			copy.LastName = LastName;
			copy.Email1Address = Email1Address;
			copy.Email2Address = Email2Address;
			copy.Email3Address = Email3Address;
			copy.BusinessTelephoneNumber = BusinessTelephoneNumber;
			copy.CompanyName = CompanyName;
			return copy;
		}
	}

	/// <summary>
	/// A distribution list in Contacts: a name for a group of addresses.
	/// </summary>
	public class DistListItem : OutlookItem
	{
		private readonly Recipients members;

		internal DistListItem(NameSpace session, MAPIFolder folder) : base(session, folder)
		{
			members = new Recipients(null);
			DLName = "";
		}

		public override OlObjectClass Class { get { return OlObjectClass.olDistributionList; } }
		public override string MessageClass { get { return "IPM.DistList"; } }
		public string DLName { get; set; }
		public override string Subject { get { return DLName; } set { DLName = value; } }

		/// <summary>
		/// Adds a member resolved as a recipient is (an address or a contact's name).
		/// </summary>
		public void AddMember(Recipient Recipient)
		{
			Recipient member = members.Add(Recipient.Name);
			member.session = session;
			if (!member.Resolve())
				throw new COMException("Outlook does not recognize the member " + Recipient.Name + ".");
		}

		internal override OutlookItem MemberwiseCopy()
		{
			DistListItem copy = new DistListItem(session, folder);
			copy.DLName = DLName;
			foreach (Recipient r in members) copy.members.Add(r.Name).session = session;
			return copy;
		}

		internal AddressEntries Entries()
		{
			AddressEntries entries = new AddressEntries();
			foreach (Recipient r in members)
				if (r.Resolve()) entries.list.Add(r.AddressEntry);
			return entries;
		}
	}

	/// <summary>
	/// The recipients or the attachments of a mail, by their position from 1.
	/// </summary>
	public abstract class MailItemList<T> : IEnumerable
	{
		protected readonly MailItem parent;
		protected readonly ArrayList list = new ArrayList();

		protected MailItemList(MailItem parent) { this.parent = parent; }

		public MailItem Parent { get { return parent; } }
		public int Count { get { return list.Count; } }

		public T Item(object Index)
		{
			int i = Convert.ToInt32(Index);
			if (i < 1 || i > list.Count)
				throw new COMException("Array index out of bounds.", unchecked((int)0x8002000B));
			return (T)list[i - 1];
		}

		internal void Drop(T entry) { list.Remove(entry); }

		public IEnumerator GetEnumerator() { return ((ArrayList)list.Clone()).GetEnumerator(); }
	}

	public class Recipients : MailItemList<Recipient>
	{
		internal Recipients(MailItem parent) : base(parent) { }

		public OlObjectClass Class { get { return OlObjectClass.olRecipients; } }

		public Recipient Add(string Name)
		{
			Recipient r = new Recipient(this, Name);
			list.Add(r);
			return r;
		}

		public bool ResolveAll()
		{
			bool all = true;
			foreach (Recipient r in list)
				all &= r.Resolve();
			return all;
		}

		internal NameSpace Session { get { return parent != null ? parent.Session : null; } }

		internal string Names(OlMailRecipientType type)
		{
			StringBuilder s = new StringBuilder();
			foreach (Recipient r in list)
				if (r.Type == type) s.Append(s.Length > 0 ? "; " : "").Append(r.Name);
			return s.ToString();
		}

		internal void SetNames(OlMailRecipientType type, string names)
		{
			foreach (Recipient r in (ArrayList)list.Clone())
				if (r.Type == type) list.Remove(r);
			foreach (string name in (names ?? "").Split(';'))
				if (name.Trim() != "")
					Add(name.Trim()).Type = type;
		}
	}

	/// <summary>
	/// A recipient resolves from an address ("Name" &lt;a@b&gt;, a@b) or from a contact's name.
	/// </summary>
	public class Recipient
	{
		private readonly Recipients parent;
		private AddressEntry entry;
		internal NameSpace session;

		internal Recipient(Recipients parent, string name)
		{
			this.parent = parent;
			Name = name;
			Type = OlMailRecipientType.olTo;
		}

		public string Name { get; private set; }
		public OlMailRecipientType Type { get; set; }
		public Recipients Parent { get { return parent; } }
		public OlObjectClass Class { get { return OlObjectClass.olRecipient; } }
		public bool Resolved { get { return entry != null; } }
		public string Address { get { return entry != null ? entry.Address : ""; } }
		public AddressEntry AddressEntry { get { return entry; } }

		public bool Resolve()
		{
			if (entry != null) return true;
			Match m = Regex.Match(Name, "^\\s*\"?([^\"<]*?)\"?\\s*<([^>]+@[^>]+)>\\s*$");
			if (m.Success)
				entry = new AddressEntry(m.Groups[1].Value.Trim() == "" ? m.Groups[2].Value : m.Groups[1].Value.Trim(), m.Groups[2].Value.Trim());
			else if (Name.IndexOf('@') > 0 && Name.IndexOf(' ') < 0)
				entry = new AddressEntry(Name, Name);
			else
				foreach (object o in (session ?? parent.Session).GetDefaultFolder(OlDefaultFolders.olFolderContacts).Items)
				{
					ContactItem c = o as ContactItem;
					if (c != null && c.Email1Address != "" && String.Compare(c.FullName, Name.Trim(), true) == 0)
					{
						entry = new AddressEntry(c.FullName, c.Email1Address);
						break;
					}
					DistListItem list = o as DistListItem;
					if (list != null && String.Compare(list.DLName, Name.Trim(), true) == 0)
					{
						entry = new AddressEntry(list.DLName, list.DLName) { members = list.Entries() };
						break;
					}
				}
			if (entry != null) Name = entry.Name;
			return entry != null;
		}

		public void Delete() { parent.Drop(this); }
	}

	public class AddressEntry
	{
		internal AddressEntry(string name, string address)
		{
			Name = name;
			Address = address;
		}

		public string Name { get; private set; }
		public string Address { get; private set; }
		public string Type { get { return "SMTP"; } }
		public string ID { get { return "SMTP:" + Address.ToUpperInvariant(); } }
		public OlObjectClass Class { get { return OlObjectClass.olAddressEntry; } }

		internal AddressEntries members;

		/// <summary>
		/// The addresses of a distribution list; a single address has none.
		/// </summary>
		public AddressEntries Members { get { return members; } }

		/// <summary>
		/// The MAPI object behind the entry: in the stand-in, the entry itself.
		/// </summary>
		public object MAPIOBJECT { get { return this; } }
	}

	public class AddressLists : IEnumerable
	{
		internal readonly ArrayList list = new ArrayList();

		public int Count { get { return list.Count; } }

		/// <summary>
		/// A list by its position (from 1) or its name.
		/// </summary>
		public AddressList Item(object Index)
		{
			if (Index is string)
			{
				foreach (AddressList l in list)
					if (String.Compare(l.Name, (string)Index, true) == 0) return l;
				throw new COMException("The operation failed. An object could not be found.", unchecked((int)0x8004010F));
			}
			return (AddressList)list[Convert.ToInt32(Index) - 1];
		}

		public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
	}

	public class AddressList
	{
		internal AddressList(string name, AddressEntries entries)
		{
			Name = name;
			AddressEntries = entries;
		}

		public string Name { get; private set; }
		public AddressEntries AddressEntries { get; private set; }
	}

	public class AddressEntries : IEnumerable
	{
		internal readonly ArrayList list = new ArrayList();

		public int Count { get { return list.Count; } }
		public OlObjectClass Class { get { return OlObjectClass.olAddressEntries; } }
		public AddressEntry Item(object Index) { return (AddressEntry)list[Convert.ToInt32(Index) - 1]; }
		public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
	}

	public class Attachments : MailItemList<Attachment>
	{
		internal Attachments(MailItem parent) : base(parent) { }

		public OlObjectClass Class { get { return OlObjectClass.olAttachments; } }

		/// <summary>
		/// Attaches a file (by value: its content is read now; by reference: its path) or an
		/// Outlook item.
		/// </summary>
		public Attachment Add(object Source, object Type = null, object Position = null, object DisplayName = null)
		{
			OlAttachmentType type = Host.Given(Type) ? (OlAttachmentType)Convert.ToInt32(Type) : OlAttachmentType.olByValue;
			Attachment a;
			if (Source is OutlookItem)
			{
				OutlookItem item = (OutlookItem)Source;
				// An item attachment holds only the item's subject and body as UTF-8 text here,
				// named after its subject, while Outlook embeds the whole item.
				a = new Attachment(this, item.Subject + ".msg", null, Encoding.UTF8.GetBytes((item.Subject ?? "") + "\r\n\r\n" + (item.Body ?? "")), OlAttachmentType.olEmbeddeditem);
			}
			else
			{
				string path = Convert.ToString(Source);
				if (!File.Exists(path))
					throw new COMException("Cannot find this file. Verify the path and file name are correct.");
				a = type == OlAttachmentType.olByReference
					? new Attachment(this, System.IO.Path.GetFileName(path), path, null, type)
					: new Attachment(this, System.IO.Path.GetFileName(path), null, File.ReadAllBytes(path), type);
			}
			if (Host.Given(DisplayName)) a.DisplayName = Convert.ToString(DisplayName);
			if (Host.Given(Position)) a.Position = Convert.ToInt32(Position);
			Insert(a);
			Host.Log("attachment added to " + parent.Describe() + ": " + a.DisplayName + " (" + a.Type + ")");
			parent.Fire("AttachmentAdd", a);
			return a;
		}

		internal void Insert(Attachment a) { list.Add(a); }

		internal int IndexOf(Attachment a) { return list.IndexOf(a) + 1; }
	}

	public class Attachment
	{
		private Attachments parent;
		private readonly byte[] content;

		internal Attachment(Attachments parent, string fileName, string pathName, byte[] content, OlAttachmentType type)
		{
			this.parent = parent;
			this.content = content;
			FileName = fileName;
			DisplayName = fileName;
			PathName = pathName ?? "";
			Type = type;
		}

		public string FileName { get; private set; }
		public string DisplayName { get; set; }
		public string PathName { get; private set; }
		public OlAttachmentType Type { get; private set; }
		public int Position { get; set; }
		public int Index { get { return parent.IndexOf(this); } }
		public Attachments Parent { get { return parent; } }
		public OlObjectClass Class { get { return OlObjectClass.olAttachment; } }
		public int Size { get { return content != null ? content.Length : 0; } }

		/// <summary>
		/// Writes the attachment to a file (a by-reference one copies the file it points to).
		/// </summary>
		public void SaveAsFile(string Path)
		{
			if (content != null)
				File.WriteAllBytes(Path, content);
			else
				File.Copy(PathName, Path, true);
			Host.Log("attachment saved: " + DisplayName + " -> " + Path);
		}

		public void Delete()
		{
			Host.Log("attachment deleted from " + parent.Parent.Describe() + ": " + DisplayName);
			parent.Drop(this);
		}

		internal Attachment CopyFor(Attachments owner)
		{
			Attachment copy = (Attachment)MemberwiseClone();
			copy.parent = owner;
			return copy;
		}
	}
}
