// Office stand-in host: the application object of an Office application other than Outlook
// (Word, Excel, PowerPoint, Access, Project, FrontPage, MapPoint, Visio, Publisher, InfoPath),
// presented under the name and version given at start: its command bars and a connection point
// for whatever application-events interface an add-in advises on. Word, Excel and PowerPoint open
// their first document in a window when they start (Activate); other events are raised by the
// `event` command, which hands the document and its window to the parameters that take them.
using System;
using System.Collections;
using System.Reflection;
using Microsoft.Office.Core;

namespace OfficeHost
{
	public partial class OfficeApplication : EventSource
	{
		private readonly string name, version;
		private readonly CommandBars commandBars;

		internal OfficeApplication(string name, string version)
		{
			this.name = name;
			this.version = version;
			commandBars = CommandBars.ForApplication(name);
			if (name.Contains("Word")) document = new Document("Document1");
			else if (name.Contains("Excel")) document = new Workbook("Book1");
			else if (name.Contains("PowerPoint")) document = new Document("Presentation1");
		}

		private readonly Document document;

		public Document Document { get { return document; } }

		/// <summary>
		/// Word and Excel show a window per document in the taskbar unless the user says otherwise.
		/// </summary>
		public bool ShowWindowsInTaskbar { get { return true; } }

		/// <summary>
		/// InfoPath's Events: the object its application events come from, the application itself.
		/// </summary>
		public object Events { get { return this; } }

		/// <summary>
		/// After the add-ins started, the first document's window is activated: Word raises
		/// DocumentChange, Excel WorkbookActivate, and each of them WindowActivate.
		/// </summary>
		internal void Activate()
		{
			if (document == null) return;
			Host.Log("window activated: \"" + ActiveWindow.Caption + "\"");
			if (document is Workbook) Fire("WorkbookActivate", null);
			else if (name.Contains("Word")) Fire("DocumentChange", null);
			Fire("WindowActivate", null);
		}

		/// <summary>
		/// A parameter named for a window (Wn, window, activatedWindow ...) takes the active window,
		/// another object the document.
		/// </summary>
		internal override object ArgumentFor(ParameterInfo parameter)
		{
			if (parameter.ParameterType != typeof(object)) return null;
			string n = parameter.Name.ToLowerInvariant();
			return n == "wn" || n.Contains("window") ? ActiveWindow : (object)document;
		}

		public string Name { get { return name; } }
		public string Version { get { return version; } }
		public CommandBars CommandBars { get { return commandBars; } }
		public bool Visible { get { return true; } }

		public void Quit() { Host.Current.Quit(); }

		/// <summary>
		/// Word's global template, where Word keeps the command bars.
		/// </summary>
		public Template NormalTemplate { get { return normal; } }

		private readonly Template normal = new Template("Normal.dot");

		/// <summary>
		/// Word's organizer: the command bars are the application's here, so a bar copied to or
		/// deleted from a template stays where it is.
		/// </summary>
		public void OrganizerCopy(string Source, string Destination, string Name, int Object)
		{
			Host.Log("organizer: \"" + Name + "\" copied from " + Source + " to " + Destination);
		}

		public void OrganizerDelete(string Source, string Name, int Object)
		{
			Host.Log("organizer: \"" + Name + "\" deleted from " + Source);
		}

		/// <summary>
		/// Every application-events interface is offered: the add-in advises on the one that its
		/// host and version call for.
		/// </summary>
		protected override bool Offers(Guid iid) { return true; }
	}

	/// <summary>
	/// A document (a Word document, a presentation), not yet saved.
	/// </summary>
	public class Document
	{
		internal Document(string name) { Name = name; }

		public string Name { get; private set; }
		public string FullName { get { return Name; } }
		public override string ToString() { return Name; }
	}

	/// <summary>
	/// Excel's workbook: its worksheets, the first one active.
	/// </summary>
	public class Workbook : Document
	{
		private readonly Sheets worksheets;

		internal Workbook(string name) : base(name) { worksheets = new Sheets(this, "Sheet1", "Sheet2", "Sheet3"); }

		public Sheets Worksheets { get { return worksheets; } }
		public Worksheet ActiveSheet { get { return worksheets[1]; } }
	}

	public class Sheets
	{
		private readonly ArrayList sheets = new ArrayList();

		internal Sheets(Workbook parent, params string[] names)
		{
			foreach (string n in names) sheets.Add(new Worksheet(parent, n));
		}

		/// <summary>
		/// A sheet by its position (from 1) or its name (the Item property).
		/// </summary>
		public Worksheet this[object Index]
		{
			get
			{
				Worksheet sheet = (Worksheet)Host.ByIndex(sheets, Index, o => String.Compare(((Worksheet)o).Name, (string)Index, true) == 0);
				if (sheet == null) throw new ArgumentException("no sheet " + Index);
				return sheet;
			}
		}
	}

	public class Worksheet
	{
		internal Worksheet(Workbook parent, string name)
		{
			Parent = parent;
			Name = name;
		}

		public Workbook Parent { get; private set; }
		public string Name { get; private set; }
	}

	public class Template
	{
		internal Template(string fullName) { FullName = fullName; }

		public string FullName { get; private set; }
		public bool Saved { get; set; }
	}
}
