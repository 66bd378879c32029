// Office stand-in host: Outlook's Options dialog (Tools > Options) and a folder's Properties
// dialog, to which add-ins add their own pages when Outlook raises OptionsPagesAdd (on the
// application, or on the NameSpace with the folder). A page is given by its ProgID or as a
// control; OK applies the pages that report changes (PropertyPage Dirty and Apply).
using System;
using System.Collections;
using System.Windows.Forms;
using ObroVik.MSO;
using OfficeHost;

namespace Microsoft.Office.Interop.Outlook
{
	public class PropertyPages : IEnumerable
	{
		internal readonly ArrayList pages = new ArrayList();
		internal readonly ArrayList titles = new ArrayList();

		public int Count { get { return pages.Count; } }
		public int Class { get { return 71; } }
		public object Item(object Index) { return pages[Convert.ToInt32(Index) - 1]; }

		/// <summary>
		/// Adds a page: the control of the ProgID, or the control given.
		/// </summary>
		public void Add(object Page, string Title)
		{
			object page = Page is string ? Host.Current.CreateByProgId((string)Page) : Page;
			if (!(page is Control))
				throw new ArgumentException("not a property page: " + Page);
			pages.Add(page);
			titles.Add(Title);
		}

		public void Remove(object Index)
		{
			int i = Convert.ToInt32(Index) - 1;
			pages.RemoveAt(i);
			titles.RemoveAt(i);
		}

		public IEnumerator GetEnumerator() { return ((ArrayList)pages.Clone()).GetEnumerator(); }
	}
}

namespace OfficeHost
{
	using Microsoft.Office.Interop.Outlook;

	public partial class Host
	{
		/// <summary>
		/// The pages of the dialog that is open (Options or a folder's Properties).
		/// </summary>
		public PropertyPages OpenPages { get; private set; }

		/// <summary>
		/// options: opens Tools > Options; properties <folder>: a folder's Properties; ok: applies
		/// the changed pages and closes the dialog; cancel: closes it.
		/// </summary>
		internal bool PerformPages(string command, string arg)
		{
			switch (command)
			{
				case "options":
					OpenPages = new PropertyPages();
					Application.Fire("OptionsPagesAdd", OpenPages);
					ListPages("Options");
					return true;
				case "properties":
				{
					MAPIFolder folder = Application.Session.FolderByPath(arg);
					OpenPages = new PropertyPages();
					Application.Session.Fire("OptionsPagesAdd", OpenPages, folder);
					ListPages(folder.Name + " Properties");
					return true;
				}
				case "ok":
				case "cancel":
					if (OpenPages == null) throw new InvalidOperationException("no dialog is open");
					for (int i = 0; i < OpenPages.Count; i++)
					{
						IPropertyPage page = OpenPages.pages[i] as IPropertyPage;
						if (command == "ok" && page != null && page.Dirty)
						{
							page.Apply();
							Log("page applied: " + OpenPages.titles[i]);
						}
						((Control)OpenPages.pages[i]).Dispose();
					}
					OpenPages = null;
					return true;
			}
			return false;
		}

		private void ListPages(string dialog)
		{
			Log("dialog \"" + dialog + "\" pages:");
			for (int i = 0; i < OpenPages.Count; i++)
				Log("  page \"" + OpenPages.titles[i] + "\" (" + OpenPages.pages[i].GetType().Name + ")");
		}
	}
}
