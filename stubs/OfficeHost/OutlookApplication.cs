// Office stand-in host: Outlook's application object with its session (NameSpace), its windows
// (explorers and inspectors, each with its own command bars) and their events, as the add-ins and
// the framework reach them by name, through the framework's Office interfaces and through these
// types.
using System;
using System.Collections;
using System.Runtime.InteropServices;
using Microsoft.Office.Core;
using ObroVik.MSO;
using OfficeHost;

namespace Microsoft.Office.Interop.Outlook
{
	/// <summary>
	/// The application as the add-ins declare it (Outlook._Application).
	/// </summary>
	public interface _Application
	{
		Explorer ActiveExplorer();
		Inspector ActiveInspector();
		object ActiveWindow();
		NameSpace GetNamespace(string Type);
		NameSpace Session { get; }
		Explorers Explorers { get; }
		Inspectors Inspectors { get; }
		object CreateItem(OlItemType ItemType);
		string Name { get; }
		string Version { get; }
		void Quit();
	}

	/// <summary>
	/// The active windows as properties: the framework reads them with GetProperty, as COM allows
	/// for a method without arguments; Application adds them as methods.
	/// </summary>
	public abstract class ApplicationWindows : EventSource
	{
		internal object activeWindow;

		protected ApplicationWindows(params string[] iids) : base(iids) { }

		public object ActiveWindow { get { return activeWindow; } }

		public Explorer ActiveExplorer
		{
			get
			{
				Explorer e = activeWindow as Explorer;
				if (e != null) return e;
				Explorers all = ((Application)this).Explorers;
				return all.Count > 0 ? all.Item(1) : null;
			}
		}
	}

	public class Application : ApplicationWindows, _Application
	{
		private readonly NameSpace session;
		private readonly Explorers explorers;
		private readonly Inspectors inspectors;
		private readonly string name, version;

		internal Application(string name, string version)
			: base("0006304E-0000-0000-C000-000000000046", "0006300E-0000-0000-C000-000000000046", "0006302C-0000-0000-C000-000000000046")
		{
			this.name = name;
			this.version = version;
			session = new NameSpace(this);
			explorers = new Explorers(this);
			inspectors = new Inspectors(this);
		}

		public string Name { get { return name; } }
		public string Version { get { return version; } }
		public OlObjectClass Class { get { return OlObjectClass.olApplication; } }
		public NameSpace Session { get { return session; } }
		public Explorers Explorers { get { return explorers; } }
		public Inspectors Inspectors { get { return inspectors; } }

		public new Explorer ActiveExplorer() { return base.ActiveExplorer; }
		public new object ActiveWindow() { return base.ActiveWindow; }

		public Inspector ActiveInspector()
		{
			Inspector i = activeWindow as Inspector;
			if (i != null) return i;
			return inspectors.Count > 0 ? inspectors.Item(inspectors.Count) : null;
		}

		public NameSpace GetNamespace(string Type)
		{
			if (Type != "MAPI")
				throw new COMException("The namespace " + Type + " is not supported.");
			return session;
		}

		public object CreateItem(OlItemType ItemType)
		{
			OutlookItem item = NewItem(ItemType);
			item.folder = session.DefaultFolderFor(item);
			return item;
		}

		internal OutlookItem NewItem(OlItemType type)
		{
			if (type == OlItemType.olContactItem) return new ContactItem(session, null);
			if (type == OlItemType.olDistributionListItem) return new DistListItem(session, null);
			if (type == OlItemType.olMailItem) return new MailItem(session, null);
			// Only mail, contact and distribution list items are made here, while Outlook's
			// CreateItem also makes appointments, tasks, notes, posts and journal items.
			throw new COMException("The stand-in makes mail and contact items only.");
		}

		public void Quit() { Host.Current.Quit(); }

		internal void Activate(object window)
		{
			if (activeWindow == window) return;
			EventSource old = activeWindow as EventSource;
			activeWindow = window;
			if (old != null) old.Fire("Deactivate");
			((EventSource)window).Fire("Activate");
		}

		/// <summary>
		/// When the active window closes, the window that takes its place is activated.
		/// </summary>
		internal void Closed(object window)
		{
			if (activeWindow != window) return;
			activeWindow = null;
			if (explorers.Count > 0) activeWindow = explorers.Item(explorers.Count);
			else if (inspectors.Count > 0) activeWindow = inspectors.Item(inspectors.Count);
			if (activeWindow != null) ((EventSource)activeWindow).Fire("Activate");
		}
	}

	/// <summary>
	/// The MAPI session: the store's top folder, the default folders and the current user.
	/// </summary>
	public class NameSpace : EventSource
	{
		private readonly Application application;
		private readonly Folders folders;
		private readonly Hashtable defaults = new Hashtable();
		private int lastEntryID;

		internal NameSpace(Application application) : base("0006308C-0000-0000-C000-000000000046")
		{
			this.application = application;
			folders = new Folders(this, this);
			// CurrentUser is a fixed entry here, while in Outlook it is the user of the profile
			// that is logged on.
			CurrentUser = new AddressEntry("Outlook User", "user@localhost");
			MAPIFolder store = folders.Add("Personal Folders");
			defaults[OlDefaultFolders.olFolderDeletedItems] = store.Folders.Add("Deleted Items");
			defaults[OlDefaultFolders.olFolderInbox] = store.Folders.Add("Inbox");
			defaults[OlDefaultFolders.olFolderOutbox] = store.Folders.Add("Outbox");
			defaults[OlDefaultFolders.olFolderSentMail] = store.Folders.Add("Sent Items");
			defaults[OlDefaultFolders.olFolderDrafts] = store.Folders.Add("Drafts");
			defaults[OlDefaultFolders.olFolderContacts] = store.Folders.Add("Contacts", OlItemType.olContactItem);
		}

		public string Type { get { return "MAPI"; } }
		public Application Application { get { return application; } }
		public OlObjectClass Class { get { return OlObjectClass.olNamespace; } }
		public Folders Folders { get { return folders; } }
		public AddressEntry CurrentUser { get; internal set; }

		/// <summary>
		/// The address book: the Contacts list, whose entries are the contacts with an e-mail
		/// address, as they are now.
		/// </summary>
		public AddressLists AddressLists
		{
			get
			{
				// The address book here has only this one Contacts list, built anew on each read,
				// while Outlook's AddressLists holds every list of the profile's address books.
				AddressEntries entries = new AddressEntries();
				foreach (object o in GetDefaultFolder(OlDefaultFolders.olFolderContacts).Items)
				{
					ContactItem c = o as ContactItem;
					if (c != null && c.Email1Address != "")
						entries.list.Add(new AddressEntry(c.FullName, c.Email1Address));
				}
				AddressLists lists = new AddressLists();
				lists.list.Add(new AddressList("Contacts", entries));
				return lists;
			}
		}

		/// <summary>
		/// The MAPI session object behind the namespace: in the stand-in, the namespace itself.
		/// </summary>
		public object MAPIOBJECT { get { return this; } }

		public MAPIFolder GetDefaultFolder(OlDefaultFolders FolderType)
		{
			MAPIFolder f = defaults[FolderType] as MAPIFolder;
			// Only Deleted Items, Inbox, Outbox, Sent Items, Drafts and Contacts exist here, so
			// asking for another default folder, such as the Calendar or Tasks, throws where
			// Outlook returns it.
			if (f == null)
				throw new COMException("The stand-in has no default folder " + FolderType + ".");
			return f;
		}

		internal MAPIFolder DefaultFolderFor(OutlookItem item)
		{
			return GetDefaultFolder(item is ContactItem || item is DistListItem ? OlDefaultFolders.olFolderContacts : OlDefaultFolders.olFolderDrafts);
		}

		/// <summary>
		/// A folder by its path below the store's top folder, as Inbox\Orders, or with the store's
		/// name in front.
		/// </summary>
		internal MAPIFolder FolderByPath(string path)
		{
			string[] parts = path.Trim('\\').Split('\\');
			MAPIFolder store = folders.Item(1);
			int start = String.Compare(parts[0], store.Name, true) == 0 ? 1 : 0;
			MAPIFolder f = store;
			for (int i = start; i < parts.Length; i++)
				f = f.Folders.Item(parts[i]);
			return f;
		}

		internal string NewEntryID()
		{
			return (++lastEntryID).ToString("X8") + "00000000";
		}
	}

	/// <summary>
	/// The open windows of one kind, explorers or inspectors, by their position from 1.
	/// </summary>
	public abstract class WindowList<T> : EventSource, IEnumerable
	{
		protected readonly Application application;
		protected readonly ArrayList list = new ArrayList();

		protected WindowList(Application application, string iid) : base(iid)
		{
			this.application = application;
		}

		public int Count { get { return list.Count; } }
		public Application Application { get { return application; } }
		public T Item(object Index) { return (T)list[Convert.ToInt32(Index) - 1]; }

		internal void Remove(T window) { list.Remove(window); }

		public IEnumerator GetEnumerator() { return ((ArrayList)list.Clone()).GetEnumerator(); }
	}

	public class Explorers : WindowList<Explorer>
	{
		internal Explorers(Application application) : base(application, "00063078-0000-0000-C000-000000000046") { }

		public OlObjectClass Class { get { return OlObjectClass.olExplorers; } }

		/// <summary>
		/// A new explorer on a folder; NewExplorer fires before it is shown.
		/// </summary>
		public Explorer Add(object Folder, object DisplayMode = null)
		{
			// DisplayMode is ignored here, while in Outlook it sets how the new explorer shows its
			// panes.
			Explorer e = new Explorer(application, Folder as MAPIFolder ?? application.Session.GetDefaultFolder(OlDefaultFolders.olFolderInbox));
			list.Add(e);
			Host.Log("explorer opened: " + e.Caption);
			Fire("NewExplorer", e);
			return e;
		}
	}

	public partial class Explorer : EventSource
	{
		private readonly Application application;
		private MAPIFolder currentFolder;
		private readonly CommandBars commandBars;
		internal readonly Selection selection = new Selection();

		internal Explorer(Application application, MAPIFolder folder)
			: base("0006304F-0000-0000-C000-000000000046", "0006300F-0000-0000-C000-000000000046")
		{
			this.application = application;
			currentFolder = folder;
			commandBars = CommandBars.ForExplorer(application.Name);
		}

		public Application Application { get { return application; } }
		public NameSpace Session { get { return application.Session; } }
		public OlObjectClass Class { get { return OlObjectClass.olExplorer; } }
		public CommandBars CommandBars { get { return commandBars; } }
		public Selection Selection { get { return selection; } }
		public string Caption { get { return currentFolder.Name + " - Microsoft Outlook"; } }

		/// <summary>
		/// Switching the folder fires BeforeFolderSwitch (which may cancel) and FolderSwitch, and
		/// empties the selection.
		/// </summary>
		public MAPIFolder CurrentFolder
		{
			get { return currentFolder; }
			set
			{
				object[] args = new object[] { value, false };
				Fire("BeforeFolderSwitch", args);
				if ((bool)args[1]) return;
				currentFolder = value;
				Host.Log("folder shown: " + value.FolderPath);
				Fire("FolderSwitch");
				Select(new object[0]);
			}
		}

		internal void Select(object[] items)
		{
			selection.list.Clear();
			selection.list.AddRange(items);
			Fire("SelectionChange");
		}

		public void Activate() { application.Activate(this); }

		public void Close()
		{
			Fire("Close");
			Host.Current.layouts.Keep(commandBars);
			application.Explorers.Remove(this);
			application.Closed(this);
			Host.Log("explorer closed: " + Caption);
		}
	}

	public class Selection : IEnumerable
	{
		internal readonly ArrayList list = new ArrayList();

		public int Count { get { return list.Count; } }
		public OlObjectClass Class { get { return OlObjectClass.olSelection; } }
		public object Item(object Index) { return list[Convert.ToInt32(Index) - 1]; }
		public IEnumerator GetEnumerator() { return ((ArrayList)list.Clone()).GetEnumerator(); }
	}

	public class Inspectors : WindowList<Inspector>
	{
		internal Inspectors(Application application) : base(application, "00063079-0000-0000-C000-000000000046") { }

		public OlObjectClass Class { get { return OlObjectClass.olInspectors; } }

		internal void Opened(Inspector i)
		{
			list.Add(i);
			MailItem mail = i.CurrentItem as MailItem;
			Host.Log("inspector opened: " + i.Caption + (mail != null ? " (" + mail.BodyFormat + ")" : ""));
			Fire("NewInspector", i);
		}
	}

	/// <summary>
	/// The window of one item.
	/// </summary>
	public class Inspector : EventSource, IOlInspector
	{
		private readonly Application application;
		private readonly OutlookItem item;
		private CommandBars commandBars;
		private bool shown;

		internal Inspector(Application application, OutlookItem item)
			: base("0006307D-0000-0000-C000-000000000046", "0006302A-0000-0000-C000-000000000046")
		{
			this.application = application;
			this.item = item;
		}

		public Application Application { get { return application; } }
		public NameSpace Session { get { return application.Session; } }
		public OlObjectClass Class { get { return OlObjectClass.olInspector; } }
		public object CurrentItem { get { return item; } }
		public string Caption { get { return (String.IsNullOrEmpty(item.Subject) ? "Untitled" : item.Subject) + " - " + (item is ContactItem ? "Contact" : "Message"); } }

		public CommandBars CommandBars
		{
			get { return commandBars ?? (commandBars = CommandBars.ForInspector(application.Name)); }
		}

		ICommandBars IOlInspector.CommandBars { get { return CommandBars; } }

		public OlEditorType EditorType
		{
			get
			{
				MailItem mail = item as MailItem;
				if (mail == null) return OlEditorType.olEditorRTF;
				switch (mail.BodyFormat)
				{
					case OlBodyFormat.olFormatHTML: return OlEditorType.olEditorHTML;
					case OlBodyFormat.olFormatRichText: return OlEditorType.olEditorRTF;
					default: return OlEditorType.olEditorText;
				}
			}
		}

		/// <summary>
		/// Shows the window: NewInspector fires for a new one, then Activate.
		/// </summary>
		public void Display(object Modal = null)
		{
			// Modal is ignored here, while in Outlook a true value keeps the window modal until it
			// closes.
			if (!shown)
			{
				shown = true;
				application.Inspectors.Opened(this);
			}
			Activate();
		}

		public void Activate() { application.Activate(this); }

		/// <summary>
		/// Closes the window; the item's Close event may cancel, and the item is saved if asked.
		/// </summary>
		public void Close(OlInspectorClose SaveMode)
		{
			if (!shown) return;
			if (item.Raise("Close")) return;
			// olPromptForSave asks nothing here and leaves the item unsaved, as olDiscard does,
			// while Outlook asks the user whether to save.
			if (SaveMode == OlInspectorClose.olSave) item.Save();
			Fire("Close");
			Host.Current.layouts.Keep(CommandBars);
			shown = false;
			application.Inspectors.Remove(this);
			application.Closed(this);
			item.inspector = null;
			Host.Log("inspector closed: " + Caption);
		}
	}
}
