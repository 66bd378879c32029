// Office stand-in host: the application object of an Office application other than Outlook
// (Word, Excel, PowerPoint, Access, Project, FrontPage, MapPoint, Visio, Publisher, InfoPath),
// presented under the name and version given at start: its command bars and a connection point
// for whatever application-events interface an add-in advises on. Its events are raised by the
// `event` command; it has no documents.
using System;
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

	public class Template
	{
		internal Template(string fullName) { FullName = fullName; }

		public string FullName { get; private set; }
		public bool Saved { get; set; }
	}
}
