// Office stand-in host: Outlook's Outlook Bar (the shortcuts pane of an explorer): its groups and
// their shortcuts to folders, files or web pages, as add-ins reach them late-bound through
// Explorer.Panes("OutlookBar").Contents.Groups. The bar belongs to the profile, so every explorer
// shows the same groups.
using System;
using System.Collections;
using OfficeHost;

namespace Microsoft.Office.Interop.Outlook
{
	public partial class Explorer
	{
		private Panes panes;

		public Panes Panes { get { return panes ?? (panes = new Panes(application)); } }
	}

	/// <summary>
	/// An explorer's panes: here the Outlook Bar.
	/// </summary>
	public class Panes
	{
		private readonly OutlookBarPane outlookBar;

		internal Panes(Application application)
		{
			outlookBar = new OutlookBarPane(application);
		}

		public int Count { get { return 1; } }
		public int Class { get { return 62; } }

		/// <summary>
		/// A pane by its 1-based index or its name.
		/// </summary>
		public OutlookBarPane Item(object Index)
		{
			if (Index is string ? String.Compare((string)Index, outlookBar.Name, true) == 0 : Convert.ToInt32(Index) == 1)
				return outlookBar;
			throw new ArgumentException("no pane " + Index);
		}
	}

	public class OutlookBarPane
	{
		private readonly OutlookBarStorage contents;

		internal OutlookBarPane(Application application)
		{
			contents = new OutlookBarStorage(application);
		}

		public string Name { get { return "OutlookBar"; } }
		public int Class { get { return 63; } }
		public bool Visible { get; set; }
		public OutlookBarStorage Contents { get { return contents; } }
	}

	public class OutlookBarStorage
	{
		private readonly Application application;

		internal OutlookBarStorage(Application application)
		{
			this.application = application;
		}

		public int Class { get { return 64; } }
		public OutlookBarGroups Groups { get { return Host.Current.OutlookBar(application.Session); } }
	}

	/// <summary>
	/// A list of named entries, reached by 1-based index or by name.
	/// </summary>
	public abstract class OutlookBarList : IEnumerable
	{
		internal readonly ArrayList list = new ArrayList();

		public int Count { get { return list.Count; } }

		protected int IndexOf(object index)
		{
			if (index is string)
			{
				for (int i = 0; i < list.Count; i++)
					if (String.Compare(NameOf(list[i]), (string)index, true) == 0) return i;
				throw new ArgumentException("no entry named " + index);
			}
			int n = Convert.ToInt32(index);
			if (n < 1 || n > list.Count) throw new ArgumentOutOfRangeException("Index");
			return n - 1;
		}

		protected void Insert(object entry, object index)
		{
			if (Host.Given(index) && Convert.ToInt32(index) >= 1 && Convert.ToInt32(index) <= list.Count) list.Insert(Convert.ToInt32(index) - 1, entry);
			else list.Add(entry);
		}

		protected abstract string NameOf(object entry);

		public IEnumerator GetEnumerator() { return ((ArrayList)list.Clone()).GetEnumerator(); }
	}

	public class OutlookBarGroups : OutlookBarList
	{
		private readonly NameSpace session;

		internal OutlookBarGroups(NameSpace session)
		{
			this.session = session;
		}

		public int Class { get { return 65; } }
		public OutlookBarGroup Item(object Index) { return (OutlookBarGroup)list[IndexOf(Index)]; }

		public OutlookBarGroup Add(string Name, object Index = null)
		{
			OutlookBarGroup group = new OutlookBarGroup(session, Name);
			Insert(group, Index);
			Host.Log("outlook bar group added: " + Name);
			return group;
		}

		public void Remove(object Index)
		{
			int i = IndexOf(Index);
			Host.Log("outlook bar group removed: " + ((OutlookBarGroup)list[i]).Name);
			list.RemoveAt(i);
		}

		protected override string NameOf(object entry) { return ((OutlookBarGroup)entry).Name; }
	}

	public class OutlookBarGroup
	{
		private readonly NameSpace session;
		private readonly OutlookBarShortcuts shortcuts = new OutlookBarShortcuts();

		internal OutlookBarGroup(NameSpace session, string name)
		{
			this.session = session;
			Name = name;
			ViewType = 0;
		}

		public string Name { get; set; }
		public int Class { get { return 66; } }
		public NameSpace Session { get { return session; } }
		public OutlookBarShortcuts Shortcuts { get { return shortcuts; } }

		/// <summary>
		/// Large (0) or small (1) icons.
		/// </summary>
		public object ViewType { get; set; }
	}

	public class OutlookBarShortcuts : OutlookBarList
	{
		public int Class { get { return 67; } }
		public OutlookBarShortcut Item(object Index) { return (OutlookBarShortcut)list[IndexOf(Index)]; }

		/// <summary>
		/// A shortcut to a folder, or to a file or web page given as text.
		/// </summary>
		public OutlookBarShortcut Add(object Target, string Name, object Index = null)
		{
			OutlookBarShortcut shortcut = new OutlookBarShortcut(Target, Name);
			Insert(shortcut, Index);
			Host.Log("outlook bar shortcut added: " + Name + " -> " + shortcut.Describe());
			return shortcut;
		}

		public void Remove(object Index)
		{
			int i = IndexOf(Index);
			Host.Log("outlook bar shortcut removed: " + ((OutlookBarShortcut)list[i]).Name);
			list.RemoveAt(i);
		}

		protected override string NameOf(object entry) { return ((OutlookBarShortcut)entry).Name; }
	}

	public class OutlookBarShortcut
	{
		internal OutlookBarShortcut(object target, string name)
		{
			Target = target;
			Name = name;
		}

		public string Name { get; set; }
		public object Target { get; private set; }
		public int Class { get { return 68; } }

		internal string Describe()
		{
			MAPIFolder folder = Target as MAPIFolder;
			return folder != null ? folder.FolderPath : Convert.ToString(Target);
		}
	}
}

namespace OfficeHost
{
	using Microsoft.Office.Interop.Outlook;

	public partial class Host
	{
		private OutlookBarGroups outlookBar;

		/// <summary>
		/// The profile's Outlook Bar: a Shortcuts group with Outlook Today (the store) and the Inbox.
		/// </summary>
		internal OutlookBarGroups OutlookBar(NameSpace session)
		{
			if (outlookBar == null)
			{
				outlookBar = new OutlookBarGroups(session);
				OutlookBarGroup shortcuts = new OutlookBarGroup(session, "Shortcuts");
				shortcuts.Shortcuts.list.Add(new OutlookBarShortcut(session.Folders.Item(1), "Outlook Today"));
				shortcuts.Shortcuts.list.Add(new OutlookBarShortcut(session.GetDefaultFolder(OlDefaultFolders.olFolderInbox), "Inbox"));
				outlookBar.list.Add(shortcuts);
			}
			return outlookBar;
		}

		/// <summary>
		/// outlookbar: lists the groups and their shortcuts; shortcut <name>: the user clicks a
		/// shortcut, and a folder's is shown in the active explorer.
		/// </summary>
		internal bool PerformOutlookBar(string command, string arg)
		{
			if (command == "outlookbar")
			{
				foreach (OutlookBarGroup group in OutlookBar(Application.Session))
				{
					Log("group \"" + group.Name + "\"");
					foreach (OutlookBarShortcut shortcut in group.Shortcuts)
						Log("  shortcut \"" + shortcut.Name + "\" -> " + shortcut.Describe());
				}
				return true;
			}
			if (command != "shortcut") return false;
			foreach (OutlookBarGroup group in OutlookBar(Application.Session))
				foreach (OutlookBarShortcut shortcut in group.Shortcuts)
					if (String.Compare(shortcut.Name, arg, true) == 0)
					{
						if (shortcut.Target is MAPIFolder) Application.ActiveExplorer().CurrentFolder = (MAPIFolder)shortcut.Target;
						else Log("opened: " + shortcut.Target);
						return true;
					}
			throw new ArgumentException("no shortcut " + arg);
		}
	}
}
