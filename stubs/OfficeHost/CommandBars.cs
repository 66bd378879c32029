// Office stand-in host: Office's command bars (Microsoft.Office.Core), one set per window, with
// the application's built-in bars, the bars and controls that add-ins add, and the events that
// reach them: CommandBars.OnUpdate through a connection point, a button's Click as its .NET event
// (to every button that shares the clicked one's Tag, as Office does).
using System;
using System.Collections;
using System.Runtime.InteropServices;
using ObroVik.MSO;
using OfficeHost;

namespace Microsoft.Office.Core
{
	public class CommandBars : EventSource, ICommandBars, IEnumerable
	{
		internal const string CommandBarsEventsIID = "000C0352-0000-0000-C000-000000000046";
		internal readonly ArrayList list = new ArrayList();
		internal readonly string window;

		internal CommandBars(string window) : base(CommandBarsEventsIID)
		{
			this.window = window;
		}

		/// <summary>
		/// An Outlook explorer's built-in bars: the menu bar with its menus, the toolbars and the
		/// item context menu.
		/// </summary>
		internal static CommandBars ForExplorer(string app)
		{
			CommandBars bars = new CommandBars(app + " explorer");
			CommandBar menu = bars.BuiltIn("Menu Bar", 6);
			bars.Menu(menu, "File", "New", "Open", "Close All Items", "Save As...", "Page Setup", "Print...", "Exit");
			bars.Menu(menu, "Edit", "Cut", "Copy", "Paste", "Delete", "Move to Folder...", "Select All");
			bars.Menu(menu, "View", "Arrange By", "Navigation Pane", "Reading Pane", "Toolbars", "Status Bar");
			bars.Menu(menu, "Go", "Mail", "Calendar", "Contacts", "Tasks", "Folder List");
			bars.Menu(menu, "Tools", "Send/Receive", "Find", "Address Book...", "Organize", "Rules and Alerts...", "Mailbox Cleanup...",
				"Empty \"Deleted Items\" Folder", "Forms", "Macro", "E-mail Accounts...", "Customize...", "Options...");
			bars.Menu(menu, "Actions", "New Mail Message", "Reply", "Reply to All", "Forward");
			bars.Menu(menu, "Help", "Microsoft Office Outlook Help", "About Microsoft Office Outlook");
			bars.Buttons(bars.BuiltIn("Standard", 1), "New", "Print", "Move to Folder", "Delete", "Reply", "Reply to All", "Forward", "Send/Receive", "Find");
			bars.Buttons(bars.BuiltIn("Advanced", 1), "Outlook Today", "Previous Folder", "Next Folder", "Up One Level", "Reading Pane");
			bars.Buttons(bars.BuiltIn("Web", 1), "Back", "Forward", "Stop", "Refresh");
			bars.Buttons(bars.BuiltIn("Context Menu", 5), "Open", "Print", "Reply", "Reply to All", "Forward", "Categories...", "Delete", "Move to Folder...", "Options...");
			Host.Current.layouts.Apply(bars);
			return bars;
		}

		/// <summary>
		/// An Outlook inspector's built-in bars.
		/// </summary>
		internal static CommandBars ForInspector(string app)
		{
			CommandBars bars = new CommandBars(app + " inspector");
			CommandBar menu = bars.BuiltIn("Menu Bar", 6);
			bars.Menu(menu, "File", "Send", "Save", "Save As...", "Save Attachments...", "Properties", "Close");
			bars.Menu(menu, "Edit", "Undo", "Cut", "Copy", "Paste", "Select All");
			bars.Menu(menu, "View", "Previous", "Next", "Toolbars", "Options...");
			bars.Menu(menu, "Insert", "File...", "Item...", "Signature");
			bars.Menu(menu, "Format", "Font...", "Plain Text", "Rich Text", "HTML");
			bars.Menu(menu, "Tools", "Spelling...", "Address Book...", "Check Names", "Forms", "Macro", "Customize...", "Options...");
			bars.Menu(menu, "Actions", "Reply", "Reply to All", "Forward");
			bars.Menu(menu, "Help", "Microsoft Office Outlook Help");
			bars.Buttons(bars.BuiltIn("Standard", 1), "Send", "Save", "Print", "Insert File...", "Check Names", "Options...");
			bars.Buttons(bars.BuiltIn("Formatting", 1), "Font", "Font Size", "Bold", "Italic", "Underline");
			Host.Current.layouts.Apply(bars);
			return bars;
		}

		/// <summary>
		/// The built-in bars of another Office application: its menu bar and two toolbars.
		/// </summary>
		internal static CommandBars ForApplication(string app)
		{
			CommandBars bars = new CommandBars(app);
			CommandBar menu = bars.BuiltIn("Menu Bar", 6);
			bars.Menu(menu, "File", "New...", "Open...", "Close", "Save", "Save As...", "Print...", "Exit");
			bars.Menu(menu, "Edit", "Undo", "Cut", "Copy", "Paste", "Find...");
			bars.Menu(menu, "View", "Normal", "Toolbars", "Zoom...");
			bars.Menu(menu, "Insert", "Picture", "Object...");
			bars.Menu(menu, "Format", "Font...", "Style...");
			bars.Menu(menu, "Tools", "Spelling...", "Macro", "COM Add-Ins...", "Customize...", "Options...");
			bars.Menu(menu, "Help", "Microsoft Office Help");
			bars.Buttons(bars.BuiltIn("Standard", 1), "New", "Open", "Save", "Print", "Cut", "Copy", "Paste", "Undo");
			bars.Buttons(bars.BuiltIn("Formatting", 1), "Font", "Font Size", "Bold", "Italic", "Underline");
			Host.Current.layouts.Apply(bars);
			return bars;
		}

		private CommandBar BuiltIn(string name, int position)
		{
			CommandBar bar = new CommandBar(this, name, position, false, true);
			bar.Visible = position != 5;
			list.Add(bar);
			return bar;
		}

		private void Menu(CommandBar menuBar, string name, params string[] items)
		{
			CommandBarPopup popup = new CommandBarPopup(menuBar, 30002 + list.Count, false, true);
			popup.Caption = "&" + name;
			popup.bar.name = name;
			popup.original = true;
			menuBar.controls.Insert(popup, 0);
			list.Add(popup.bar);
			Buttons(popup.bar, items);
		}

		private void Buttons(CommandBar bar, params string[] captions)
		{
			foreach (string caption in captions)
			{
				CommandBarButton button = new CommandBarButton(bar, 100 + Math.Abs(caption.GetHashCode() % 30000), false, true);
				button.Caption = caption;
				button.original = true;
				bar.controls.Insert(button, 0);
			}
		}

		public int Count { get { return list.Count; } }
		public object Parent { get { return null; } }

		/// <summary>
		/// A bar by its position (from 1) or its name.
		/// </summary>
		public CommandBar this[object Index]
		{
			get
			{
				CommandBar bar = (CommandBar)Host.ByIndex(list, Index, o => String.Compare(((CommandBar)o).Name, (string)Index, true) == 0);
				if (bar == null)
					throw new ArgumentException("Invalid procedure call or argument (" + Index + ").");
				return bar;
			}
		}

		/// <summary>
		/// A new bar; a name that is taken fails, as in Office.
		/// </summary>
		public CommandBar Add(object Name, object Position, object MenuBar, object Temporary)
		{
			string name = Host.Given(Name) ? Convert.ToString(Name) : "Custom " + (list.Count + 1);
			foreach (CommandBar bar in list)
				if (String.Compare(bar.Name, name, true) == 0)
					throw new ArgumentException("Invalid procedure call or argument (a bar named " + name + " exists).");
			// The MenuBar argument is ignored in this stub, so the new bar never replaces the
			// active menu bar, unlike Office, where MenuBar true makes the added bar the window's
			// menu bar.
			CommandBar added = new CommandBar(this, name, Host.Given(Position) ? Convert.ToInt32(Position) : 4,
				Host.Given(Temporary) && Convert.ToBoolean(Temporary), false);
			list.Add(added);
			if (!Host.Current.restoring)
				Host.Log("bar added to " + window + ": \"" + name + "\"" + (added.Temporary ? " (temporary)" : ""));
			return added;
		}

		/// <summary>
		/// The first control on any bar that matches the type, id and tag given (and is visible if
		/// asked).
		/// </summary>
		public CommandBarControl FindControl(object Type, object Id, object Tag, object Visible)
		{
			foreach (CommandBar bar in list)
			{
				CommandBarControl c = bar.FindControl(Type, Id, Tag, Visible, false);
				if (c != null) return c;
			}
			return null;
		}

		ICommandBar _ICommandBars.Add(object Name, object Position, object MenuBar, object Temporary) { return Add(Name, Position, MenuBar, Temporary); }
		ICommandBar _ICommandBars.this[object Index] { get { return this[Index]; } }
		ICommandBarControl _ICommandBars.FindControl(object Type, object Id, object Tag, object Visible) { return FindControl(Type, Id, Tag, Visible); }

		public IEnumerator GetEnumerator() { return ((ArrayList)list.Clone()).GetEnumerator(); }

		/// <summary>
		/// Office raises OnUpdate before it shows a menu such as the context menu.
		/// </summary>
		internal void Update()
		{
			Fire("OnUpdate");
		}

		internal void Remove(CommandBar bar)
		{
			list.Remove(bar);
			Host.Log("bar deleted from " + window + ": \"" + bar.Name + "\"");
		}
	}

	public class CommandBar : ICommandBar
	{
		internal readonly CommandBars parent;
		internal string name;
		internal readonly CommandBarControls controls;
		internal CommandBarPopup owner;

		internal CommandBar(CommandBars parent, string name, int position, bool temporary, bool builtIn)
		{
			this.parent = parent;
			this.name = name;
			Position = (OBDELIXMsoBarPosition)position;
			Temporary = temporary;
			BuiltIn = builtIn;
			Enabled = true;
			Context = "";
			controls = new CommandBarControls(this);
		}

		public string Name { get { return name; } set { name = value; } }
		public string NameLocal { get { return name; } set { name = value; } }
		public bool BuiltIn { get; private set; }
		public bool Temporary { get; private set; }
		public bool Visible { get; set; }
		public bool Enabled { get; set; }
		public OBDELIXMsoBarPosition Position { get; set; }
		public int Left { get; set; }
		public int Top { get; set; }
		public int RowIndex { get; set; }
		public OBDELIXMsoBarProtection Protection { get; set; }
		public string Context { get; set; }
		public object Parent { get { return parent; } }
		public CommandBarControls Controls { get { return controls; } }
		public int Index { get { return parent.list.IndexOf(this) + 1; } }

		/// <summary>
		/// 0 a toolbar, 1 the menu bar, 2 a popup (context menus and the menus of popups).
		/// </summary>
		public OBDELIXMsoBarType Type { get { return (OBDELIXMsoBarType)((int)Position == 6 ? 1 : (int)Position == 5 || owner != null ? 2 : 0); } }

		public CommandBarControl FindControl(object Type, object Id, object Tag, object Visible, object Recursive)
		{
			bool recursive = Host.Given(Recursive) && Convert.ToBoolean(Recursive);
			foreach (CommandBarControl c in controls.list)
			{
				if ((!Host.Given(Type) || Convert.ToInt32(Type) == (int)c.Type)
					&& (!Host.Given(Id) || Convert.ToInt32(Id) == 0 || Convert.ToInt32(Id) == c.Id)
					&& (!Host.Given(Tag) || Convert.ToString(Tag) == c.Tag)
					&& (!Host.Given(Visible) || !Convert.ToBoolean(Visible) || c.Visible))
					return c;
				CommandBarPopup popup = c as CommandBarPopup;
				if (recursive && popup != null)
				{
					CommandBarControl inner = popup.bar.FindControl(Type, Id, Tag, Visible, true);
					if (inner != null) return inner;
				}
			}
			return null;
		}

		public void Delete()
		{
			if (BuiltIn)
				throw new ArgumentException("A built-in bar cannot be deleted.");
			parent.Remove(this);
		}

		ICommandBarControls ICommandBar.Controls { get { return controls; } }
		ICommandBarControl ICommandBar.FindControl(object Type, object Id, object Tag, object Visible, object Recursive) { return FindControl(Type, Id, Tag, Visible, Recursive); }
	}

	public class CommandBarControls : ICommandBarControls, IEnumerable
	{
		private readonly CommandBar parent;
		internal readonly ArrayList list = new ArrayList();

		internal CommandBarControls(CommandBar parent) { this.parent = parent; }

		public int Count { get { return list.Count; } }
		public CommandBar Parent { get { return parent; } }

		/// <summary>
		/// A control by its position (from 1) or its caption.
		/// </summary>
		public CommandBarControl this[object Index]
		{
			get
			{
				CommandBarControl c = (CommandBarControl)Host.ByIndex(list, Index,
					o => String.Compare(((CommandBarControl)o).Caption.Replace("&", ""), ((string)Index).Replace("&", ""), true) == 0);
				if (c == null)
					throw new ArgumentException("Invalid procedure call or argument (" + Index + ").");
				return c;
			}
		}

		/// <summary>
		/// A new control of the type given (a button by default) before the position given (at the
		/// end by default); an Id makes it a copy of that built-in control.
		/// </summary>
		public CommandBarControl Add(object Type, object Id, object Parameter, object Before, object Temporary)
		{
			int type = Host.Given(Type) ? Convert.ToInt32(Type) : 1;
			int id = Host.Given(Id) ? Convert.ToInt32(Id) : 0;
			bool temporary = Host.Given(Temporary) && Convert.ToBoolean(Temporary);
			bool builtIn = id > 1;
			CommandBarControl c;
			switch (type)
			{
				case 1: c = new CommandBarButton(parent, builtIn ? id : 1, temporary, builtIn); break;
				case 10: c = new CommandBarPopup(parent, builtIn ? id : 1, temporary, builtIn); break;
				case 2: case 3: case 4: c = new CommandBarComboBox(parent, (MsoControlType)type, builtIn ? id : 1, temporary, builtIn); break;
				default: c = new CommandBarControl(parent, (MsoControlType)type, builtIn ? id : 1, temporary, builtIn); break;
			}
			if (builtIn)
			{
				CommandBarControl original = parent.parent.FindControl(Type, id, null, null);
				c.Caption = original != null ? original.Caption : "Control " + id;
			}
			if (Host.Given(Parameter)) c.Parameter = Convert.ToString(Parameter);
			Insert(c, Host.Given(Before) ? Convert.ToInt32(Before) : 0);
			Host.Current.Added(c);
			return c;
		}

		/// <summary>
		/// Puts a control before a position (from 1); past the end or 0 means at the end.
		/// </summary>
		internal void Insert(CommandBarControl c, int before)
		{
			c.parent = parent;
			if (before >= 1 && before <= list.Count) list.Insert(before - 1, c);
			else list.Add(c);
		}

		ICommandBarControl ICommandBarControls.Add(object Type, object Id, object Parameter, object Before, object Temporary) { return Add(Type, Id, Parameter, Before, Temporary); }
		ICommandBarControl ICommandBarControls.this[object Index] { get { return this[Index]; } }

		public IEnumerator GetEnumerator() { return ((ArrayList)list.Clone()).GetEnumerator(); }
	}

	public class CommandBarControl : ICommandBarControl
	{
		internal CommandBar parent;
		private string caption = "";
		internal bool original;

		internal CommandBarControl(CommandBar parent, MsoControlType type, int id, bool temporary, bool builtIn)
		{
			this.parent = parent;
			Type = type;
			Id = id;
			Temporary = temporary;
			BuiltIn = builtIn;
			Visible = Enabled = true;
			Tag = TooltipText = DescriptionText = OnAction = Parameter = HelpFile = "";
		}

		public MsoControlType Type { get; private set; }
		public int Id { get; private set; }
		public bool BuiltIn { get; private set; }
		public bool Temporary { get; private set; }
		public string Caption { get { return caption; } set { caption = value ?? ""; } }
		public string Tag { get; set; }
		public string TooltipText { get; set; }
		public string DescriptionText { get; set; }
		public string OnAction { get; set; }
		public string Parameter { get; set; }
		public string HelpFile { get; set; }
		public int HelpContextId { get; set; }
		public object OLEUsage { get; set; }
		public int Priority { get; set; }
		public int Width { get; set; }
		public bool Visible { get; set; }
		public bool Enabled { get; set; }
		public bool BeginGroup { get; set; }
		public CommandBar Parent { get { return parent; } }
		public int Index { get { return parent.controls.list.IndexOf(this) + 1; } }

		/// <summary>
		/// Temporary is ignored in this stub, and the control is removed for good. In Office,
		/// Temporary true deletes the control for the current session only, and it shows again in
		/// the next.
		/// </summary>
		public void Delete(object Temporary = null)
		{
			parent.controls.list.Remove(this);
			Host.Log("control deleted from " + parent.parent.window + " \"" + parent.Name + "\": " + Describe());
		}

		/// <summary>
		/// Moves the control to another bar (or this one) before the position given.
		/// </summary>
		public CommandBarControl Move(object Bar, object Before)
		{
			parent.controls.list.Remove(this);
			CommandBar target = Host.Given(Bar) ? (CommandBar)Bar : parent;
			target.controls.Insert(this, Host.Given(Before) ? Convert.ToInt32(Before) : 0);
			return this;
		}

		/// <summary>
		/// Runs the control as a click does.
		/// </summary>
		public virtual void Execute() { }

		ICommandBar ICommandBarControl.Parent { get { return parent; } }
		void ICommandBarControl.Move(object Bar, object Before) { Move(Bar, Before); }

		internal virtual string Describe()
		{
			return (this is CommandBarPopup ? "popup" : this is CommandBarButton ? "button" : "control") + " \"" + Caption + "\"" +
				(Tag != "" ? " tag=\"" + Tag + "\"" : "") + (Visible ? "" : " hidden") + (Enabled ? "" : " disabled") + (BeginGroup ? " group" : "");
		}
	}

	public class CommandBarButton : CommandBarControl, ICommandBarButton
	{
		internal CommandBarButton(CommandBar parent, int id, bool temporary, bool builtIn) : base(parent, MsoControlType.msoControlButton, id, temporary, builtIn)
		{
			ShortcutText = "";
		}

		public event _CommandBarButtonEvents_ClickEventHandler Click;

		public OBDELIXMsoButtonState State { get; set; }
		public OBDELIXMsoButtonStyle Style { get; set; }
		public bool BuiltInFace { get; set; }
		public int FaceId { get; set; }
		public OBDELIXMsoCommandBarButtonHyperlinkType HyperlinkType { get; set; }
		public string ShortcutText { get; set; }
		public IPictureDisp Picture { get; set; }
		public IPictureDisp Mask { get; set; }

		/// <summary>
		/// The face image, as PasteFace takes it from the clipboard.
		/// </summary>
		internal System.Drawing.Image Face { get; private set; }

		public void PasteFace()
		{
			Face = System.Windows.Forms.Clipboard.GetImage();
		}

		/// <summary>
		/// A click: Click fires on every button with this one's Tag (only on this one without a
		/// Tag), in every window.
		/// </summary>
		public override void Execute()
		{
			bool cancelDefault = false;
			foreach (CommandBarButton b in Host.Current.ButtonsLike(this))
				if (b.Click != null)
					b.Click(this, ref cancelDefault);
			if (!cancelDefault && BuiltIn)
				Host.Current.BuiltInAction(this);
		}

		internal override string Describe()
		{
			return base.Describe() + (State == OBDELIXMsoButtonState.obdelixMsoButtonDown ? " down" : "");
		}
	}

	public class CommandBarPopup : CommandBarControl, ICommandBarPopup
	{
		internal readonly CommandBar bar;

		internal CommandBarPopup(CommandBar parent, int id, bool temporary, bool builtIn) : base(parent, MsoControlType.msoControlPopup, id, temporary, builtIn)
		{
			bar = new CommandBar(parent.parent, "", 5, temporary, builtIn);
			bar.owner = this;
		}

		public CommandBar CommandBar { get { return bar; } }
		public CommandBarControls Controls { get { return bar.controls; } }
		ICommandBar ICommandBarPopup.CommandBar { get { return bar; } }
		ICommandBarControls ICommandBarPopup.Controls { get { return bar.controls; } }
	}

	/// <summary>
	/// An edit, drop-down or combo box; the add-ins here set nothing on it beyond the control.
	/// </summary>
	public class CommandBarComboBox : CommandBarControl, ICommandBarComboBox
	{
		internal CommandBarComboBox(CommandBar parent, MsoControlType type, int id, bool temporary, bool builtIn) : base(parent, type, id, temporary, builtIn) { }
	}

	/// <summary>
	/// The object that an Office application hands to an add-in in OnConnection.
	/// </summary>
	public class COMAddIn
	{
		internal COMAddIn(string progId, string description)
		{
			ProgId = progId;
			Description = description;
		}

		public string ProgId { get; private set; }
		public string Description { get; set; }
		/// <summary>
		/// Connect is a plain stored value in this stub, so setting it to false does not disconnect
		/// or unload the add-in, unlike Office, where it does.
		/// </summary>
		public bool Connect { get; set; }
		public object Object { get; set; }
	}
}
