// Office stand-in host: the commands that stand for what a user does in Outlook (a mail arrives,
// the user selects, opens, right-clicks, clicks, replies, sends, answers a dialog, quits), one a
// line, with arguments split at blanks outside double quotes and named ones written name=value.
//   mail [folder] subject= from= to= cc= body= html= format=plain|html|rtf attach=file...
//   contact FirstName= LastName= Email1Address= CompanyName= ...   distlist <name> <member>...   folder <path>   user name= address=
//   list [folder]   goto <folder>   select <n>...   open <n>   new [contact] [prop=value...]
//   set prop=value...   attach <file>   save   send   close [save]   reply   replyall   forward
//   delete   move <folder>   explorer [folder]   activate explorer|inspector [n]
//   bars [all]   rightclick   click <caption or Bar>Popup>Caption>
//   forms   press <button text>   type <control> <text>   check <control>   choose <list> <entry>   closeform
//   ribbon   ribbonclick <id or label>   panes   pane <title> show|hide   calc <Function>(args) (Office 12, Office12.cs)
//   outlookbar   shortcut ... (OutlookBar.cs)   options   properties <folder>   ok   cancel (OptionPages.cs)
//   event <name> [args...] (an application event)   echo <text>   wait <ms> (script only)   quit
//   opendb <file>   closedb   openobject <type> <name>   closeobject [<name>] (Access, Access.cs)
using System;
using System.Collections;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Microsoft.Office.Core;
using Microsoft.Office.Interop.Outlook;

namespace OfficeHost
{
	public partial class Host
	{
		/// <summary>
		/// Carries out one command line; see README for the list.
		/// </summary>
		public void Execute(string line)
		{
			try
			{
				TrackForms();
				Perform(line);
			}
			finally
			{
				ReportAdded();
				TrackForms();
			}
		}

		private void Perform(string line)
		{
			ArrayList words = new ArrayList();
			foreach (Match m in Regex.Matches(line.Trim(), "\"((?:[^\"]|\"\")*)\"|(\\S+=\"(?:[^\"]|\"\")*\")|(\\S+)"))
				words.Add(m.Groups[1].Success ? m.Groups[1].Value.Replace("\"\"", "\"") : m.Value);
			if (words.Count == 0 || ((string)words[0]).StartsWith("#")) return;
			string command = ((string)words[0]).ToLowerInvariant();
			ArrayList plain = new ArrayList();
			Hashtable named = new Hashtable(StringComparer.OrdinalIgnoreCase);
			ArrayList attach = new ArrayList();
			for (int i = 1; i < words.Count; i++)
			{
				Match m = Regex.Match((string)words[i], "^(\\w+)=\"?(.*?)\"?$", RegexOptions.Singleline);
				if (m.Success && command != "echo")
				{
					string value = m.Groups[2].Value.Replace("\"\"", "\"");
					if (String.Compare(m.Groups[1].Value, "attach", true) == 0) attach.Add(value);
					else named[m.Groups[1].Value] = value;
				}
				else plain.Add(words[i]);
			}
			string arg = plain.Count > 0 ? String.Join(" ", (string[])plain.ToArray(typeof(string))) : "";
			if (PerformOffice12(command, arg, plain, named)) return;
			if (Application == null && Array.IndexOf(new string[] { "echo", "bars", "click", "event", "forms", "press", "type", "check", "closeform", "quit", "opendb", "closedb", "openobject", "closeobject" }, command) < 0)
				throw new InvalidOperationException(command + " is an Outlook command");
			NameSpace ns = Application != null ? Application.Session : null;
			Explorer explorer = Application != null ? Application.ActiveExplorer() : null;
			switch (command)
			{
				case "event":
				{
					// with no arguments, or naming the document, the event takes the document and its window
					Document document = Application == null ? ((OfficeApplication)HostApplication).Document : null;
					bool own = Application == null && (plain.Count == 1 || (plain.Count == 2 && document != null && (string)plain[1] == document.Name));
					HostApplication.Fire((string)plain[0], own ? null : plain.GetRange(1, plain.Count - 1).ToArray());
					break;
				}
				case "echo":
					Log(arg);
					break;
				case "opendb":
					Access().OpenDatabase(arg);
					break;
				case "closedb":
					Access().CloseDatabase();
					break;
				case "openobject":
					Access().OpenObject((string)plain[0], Rest(plain));
					break;
				case "closeobject":
					Access().CloseObject(arg);
					break;
				case "user":
					ns.CurrentUser = new AddressEntry((string)named["name"] ?? arg, (string)named["address"]);
					break;
				case "folder":
				{
					MAPIFolder f = ns.Folders.Item(1);
					foreach (string part in arg.Trim('\\').Split('\\'))
					{
						MAPIFolder next = null;
						foreach (MAPIFolder sub in f.Folders)
							if (String.Compare(sub.Name, part, true) == 0) next = sub;
						f = next ?? f.Folders.Add(part);
					}
					break;
				}
				case "mail":
				{
					MAPIFolder f = arg != "" ? ns.FolderByPath(arg) : ns.GetDefaultFolder(OlDefaultFolders.olFolderInbox);
					MailItem mail = (MailItem)Application.NewItem(OlItemType.olMailItem);
					mail.folder = f;
					Fill(mail, named);
					Match from = Regex.Match((string)named["from"] ?? "Sender <sender@localhost>", "^\\s*\"?([^\"<]*?)\"?\\s*<([^>]+)>\\s*$");
					mail.SenderName = from.Success ? from.Groups[1].Value : (string)named["from"];
					mail.SenderEmailAddress = from.Success ? from.Groups[2].Value : (string)named["from"];
					if (named["to"] == null) mail.To = ns.CurrentUser.Name + " <" + ns.CurrentUser.Address + ">";
					mail.Recipients.ResolveAll();
					mail.ReceivedTime = DateTime.Now;
					mail.Saved = true;
					foreach (string file in attach)
						mail.Attachments.Add(file);
					mail.Move(f);
					if (f == ns.GetDefaultFolder(OlDefaultFolders.olFolderInbox))
					{
						Application.Fire("NewMail");
						Application.Fire("NewMailEx", mail.EntryID);
					}
					break;
				}
				case "distlist":
				{
					DistListItem list = (DistListItem)Application.CreateItem(OlItemType.olDistributionListItem);
					list.DLName = (string)plain[0];
					for (int i = 1; i < plain.Count; i++)
						list.AddMember(new Recipient(null, (string)plain[i]));
					list.Save();
					break;
				}
				case "contact":
				{
					ContactItem c = (ContactItem)Application.CreateItem(OlItemType.olContactItem);
					Fill(c, named);
					c.Save();
					break;
				}
				case "list":
					if (arg == "") ListFolders(ns.Folders, "");
					else ListItems(ns.FolderByPath(arg));
					break;
				case "goto":
					explorer.CurrentFolder = ns.FolderByPath(arg);
					break;
				case "select":
				{
					ArrayList items = new ArrayList();
					foreach (string n in plain)
						items.Add(explorer.CurrentFolder.Items.Item(Int32.Parse(n)));
					explorer.Select(items.ToArray());
					Log("selected: " + items.Count + " item(s) in " + explorer.CurrentFolder.FolderPath);
					break;
				}
				case "open":
					((OutlookItem)explorer.CurrentFolder.Items.Item(Int32.Parse(arg))).Display();
					break;
				case "new":
				{
					OutlookItem item = (OutlookItem)Application.CreateItem(arg == "contact" ? OlItemType.olContactItem : OlItemType.olMailItem);
					Fill(item, named);
					item.Display();
					break;
				}
				case "set":
					Fill(CurrentItem(), named);
					break;
				case "attach":
					((MailItem)CurrentItem()).Attachments.Add(arg);
					break;
				case "save":
					CurrentItem().Save();
					break;
				case "send":
					((MailItem)CurrentItem()).Send();
					break;
				case "close":
				{
					Inspector i = Application.ActiveInspector();
					if (i != null) i.Close(arg == "save" ? OlInspectorClose.olSave : OlInspectorClose.olDiscard);
					break;
				}
				case "reply":
					((MailItem)CurrentItem()).Reply().Display();
					break;
				case "replyall":
					((MailItem)CurrentItem()).ReplyAll().Display();
					break;
				case "forward":
					((MailItem)CurrentItem()).Forward().Display();
					break;
				case "delete":
					foreach (OutlookItem item in Chosen()) item.Delete();
					break;
				case "move":
				{
					MAPIFolder f = ns.FolderByPath(arg);
					foreach (OutlookItem item in Chosen()) item.Move(f);
					break;
				}
				case "explorer":
					Application.Explorers.Add(arg != "" ? ns.FolderByPath(arg) : explorer.CurrentFolder).Activate();
					break;
				case "activate":
					if (arg.StartsWith("inspector")) Application.Inspectors.Item(plain.Count > 1 ? Int32.Parse((string)plain[1]) : Application.Inspectors.Count).Activate();
					else Application.Explorers.Item(plain.Count > 1 ? Int32.Parse((string)plain[1]) : 1).Activate();
					break;
				case "bars":
					ListBars(ActiveBars(), arg == "all");
					break;
				case "rightclick":
				{
					if (explorer.Selection.Count == 0)
						throw new InvalidOperationException("nothing is selected");
					explorer.CommandBars.Update();
					ReportAdded();
					Log("context menu:");
					ListControls(explorer.CommandBars["Context Menu"], "  ", true);
					break;
				}
				case "click":
					Click(arg);
					break;
				case "forms":
					foreach (Form form in TrackForms())
						{
							// a message box shows its text itself (Mono keeps it in msgbox_text)
							FieldInfo text = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
							Log("form: \"" + form.Text + "\" (" + form.GetType().Name + ")" + (text != null ? ": " + text.GetValue(form) : ""));
						}
					break;
				case "press":
					Press(arg);
					break;
				case "type":
				{
					Control c = FindOnForm((string)plain[0]);
					c.Text = Rest(plain);
					break;
				}
				case "check":
				{
					Control c = FindOnForm(arg);
					PropertyInfo p = c.GetType().GetProperty("Checked");
					p.SetValue(c, !(bool)p.GetValue(c, null), null);
					Log("checked: " + c.Name + " = " + p.GetValue(c, null));
					break;
				}
				case "choose":
					Choose(FindOnForm((string)plain[0]), Rest(plain));
					break;
				case "closeform":
					TopForm().Close();
					break;
				case "quit":
					Quit();
					break;
				default:
					throw new ArgumentException("unknown command " + command);
			}
		}

		private OfficeApplication Access()
		{
			if (key != "Access") throw new InvalidOperationException("an Access command");
			return (OfficeApplication)HostApplication;
		}

		/// <summary>
		/// The plain words of a command after the first, joined with blanks.
		/// </summary>
		private static string Rest(ArrayList plain)
		{
			return String.Join(" ", (string[])plain.GetRange(1, plain.Count - 1).ToArray(typeof(string)));
		}

		/// <summary>
		/// Sets an item's properties from name=value pairs (BodyFormat takes plain, html or rtf).
		/// </summary>
		private static void Fill(object item, Hashtable named)
		{
			foreach (DictionaryEntry e in named)
			{
				string name = (string)e.Key, value = (string)e.Value;
				if (String.Compare(name, "from", true) == 0) continue;
				if (String.Compare(name, "format", true) == 0) name = "BodyFormat";
				if (String.Compare(name, "html", true) == 0) name = "HTMLBody";
				PropertyInfo p = item.GetType().GetProperty(name, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
				if (p == null || !p.CanWrite || p.GetSetMethod() == null)
					throw new ArgumentException(item.GetType().Name + " has no property " + name + " to set");
				object v = value.Replace("\\n", "\r\n");
				if (p.PropertyType == typeof(OlBodyFormat))
					v = value == "html" ? OlBodyFormat.olFormatHTML : value == "rtf" ? OlBodyFormat.olFormatRichText : OlBodyFormat.olFormatPlain;
				else if (p.PropertyType != typeof(string))
					v = Convert.ChangeType(value, p.PropertyType);
				p.SetValue(item, v, null);
			}
		}

		/// <summary>
		/// The item of the active inspector, or else the first item selected in the explorer.
		/// </summary>
		private OutlookItem CurrentItem()
		{
			Inspector i = Application.activeWindow as Inspector;
			if (i != null) return (OutlookItem)i.CurrentItem;
			ArrayList chosen = Chosen();
			if (chosen.Count == 0) throw new InvalidOperationException("no item is open or selected");
			return (OutlookItem)chosen[0];
		}

		private ArrayList Chosen()
		{
			ArrayList list = new ArrayList();
			Inspector i = Application.activeWindow as Inspector;
			if (i != null) list.Add(i.CurrentItem);
			else foreach (object o in Application.ActiveExplorer().Selection) list.Add(o);
			return list;
		}

		private static void ListFolders(Folders folders, string indent)
		{
			foreach (MAPIFolder f in folders)
			{
				Log(indent + f.Name + " (" + f.Items.Count + ")");
				ListFolders(f.Folders, indent + "  ");
			}
		}

		private static void ListItems(MAPIFolder folder)
		{
			Log(folder.FolderPath + ": " + folder.Items.Count + " item(s)");
			int n = 0;
			foreach (OutlookItem item in folder.Items)
			{
				StringBuilder s = new StringBuilder("  " + (++n) + ". " + item.Describe());
				MailItem mail = item as MailItem;
				if (mail != null)
				{
					s.Append(" from \"" + mail.SenderName + "\" to \"" + mail.To + "\" " + mail.BodyFormat);
					foreach (Attachment a in mail.Attachments)
						s.Append("\r\n     attachment: " + a.DisplayName + " (" + a.Type + ", " + a.Size + " bytes)");
				}
				ContactItem contact = item as ContactItem;
				if (contact != null)
					s.Append(" " + contact.FullName + " <" + contact.Email1Address + ">");
				Log(s.ToString());
			}
		}

		private CommandBars ActiveBars()
		{
			if (Application == null) return ((OfficeApplication)HostApplication).CommandBars;
			Explorer e = Application.activeWindow as Explorer;
			if (e != null) return e.CommandBars;
			Inspector i = Application.activeWindow as Inspector;
			if (i != null) return i.CommandBars;
			throw new InvalidOperationException("no window is open");
		}

		/// <summary>
		/// The add-ins' bars and controls, and the built-in bars and menus they were added to (with
		/// "all", every bar and control).
		/// </summary>
		private static void ListBars(CommandBars bars, bool all)
		{
			Log("bars of " + bars.window + ":");
			foreach (CommandBar bar in bars)
			{
				if (bar.owner != null || !all && bar.BuiltIn && !HasAdded(bar)) continue;
				Log("  bar \"" + bar.Name + "\"" + (bar.BuiltIn ? " built-in" : "") + (bar.Visible ? "" : " hidden") + (bar.Enabled ? "" : " disabled"));
				ListControls(bar, "    ", all);
			}
		}

		private static void ListControls(CommandBar bar, string indent, bool all)
		{
			foreach (CommandBarControl c in bar.Controls)
			{
				CommandBarPopup popup = c as CommandBarPopup;
				if (!all && c.original && (popup == null || !HasAdded(popup.CommandBar))) continue;
				Log(indent + c.Describe());
				if (popup != null) ListControls(popup.CommandBar, indent + "  ", all || !c.original);
			}
		}

		private static bool HasAdded(CommandBar bar)
		{
			foreach (CommandBarControl c in bar.Controls)
				if (!c.original || c is CommandBarPopup && HasAdded(((CommandBarPopup)c).CommandBar)) return true;
			return false;
		}

		/// <summary>
		/// Clicks a control of the active window by caption: "Caption", or a path such as
		/// "Bar>Popup>Caption" or "Popup>Caption" (the &amp; of a caption can be left out).
		/// </summary>
		private void Click(string path)
		{
			string[] steps = path.Split('>');
			CommandBars bars = ActiveBars();
			CommandBarControl found = null;
			foreach (CommandBar bar in bars)
			{
				if (bar.owner != null) continue;
				if (steps.Length > 1 && Same(bar.Name, steps[0]))
					found = Walk(bar, steps, 1);
				if (found == null)
					found = Walk(bar, steps, 0);
				if (found != null) break;
			}
			if (found == null)
				throw new ArgumentException("no control " + path + " in the active window");
			if (!found.Enabled || !found.Visible)
				throw new InvalidOperationException("the control " + path + " is disabled or hidden");
			Log("clicked: " + found.Describe());
			if (found is CommandBarPopup)
				ListControls(((CommandBarPopup)found).CommandBar, "  ", true);
			else
				found.Execute();
		}

		private static CommandBarControl Walk(CommandBar bar, string[] steps, int i)
		{
			foreach (CommandBarControl c in bar.Controls)
			{
				if (Same(c.Caption, steps[i]))
				{
					if (i == steps.Length - 1) return c;
					if (c is CommandBarPopup)
					{
						CommandBarControl inner = Walk(((CommandBarPopup)c).CommandBar, steps, i + 1);
						if (inner != null) return inner;
					}
				}
				else if (i == 0 && steps.Length == 1 && c is CommandBarPopup)
				{
					CommandBarControl inner = Walk(((CommandBarPopup)c).CommandBar, steps, 0);
					if (inner != null) return inner;
				}
			}
			return null;
		}

		private static bool Same(string caption, string wanted)
		{
			return String.Compare(caption.Replace("&", "").Trim(), wanted.Replace("&", "").Trim(), true) == 0;
		}

		private static readonly ArrayList shownForms = new ArrayList();

		/// <summary>
		/// The visible forms in the order they were seen to open (checked before and after each
		/// command), so that the last one is the dialog on top.
		/// </summary>
		private static ArrayList TrackForms()
		{
			ArrayList open = new ArrayList();
			foreach (Form form in System.Windows.Forms.Application.OpenForms)
				if (form.Visible) open.Add(form);
			foreach (Form form in shownForms.ToArray())
				if (!open.Contains(form)) shownForms.Remove(form);
			foreach (Form form in open)
				if (!shownForms.Contains(form)) shownForms.Add(form);
			return (ArrayList)shownForms.Clone();
		}

		private static Form TopForm()
		{
			ArrayList forms = TrackForms();
			if (forms.Count == 0) throw new InvalidOperationException("no form is open");
			return (Form)forms[forms.Count - 1];
		}

		/// <summary>
		/// Clicks a button of the top form by its text.
		/// </summary>
		private static void Press(string text)
		{
			Form form = TopForm();
			foreach (Control c in AllControls(form))
				if (c is ButtonBase && Same(c.Text, text))
				{
					Log("pressed: \"" + c.Text + "\" on \"" + form.Text + "\"");
					if (c is Button) ((Button)c).PerformClick();
					else c.GetType().GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(c, new object[] { EventArgs.Empty });
					return;
				}
			throw new ArgumentException("no button " + text + " on \"" + form.Text + "\"");
		}

		/// <summary>
		/// Selects an entry of a list: a tree view's node by its path, a list or combo box's item
		/// by its text.
		/// </summary>
		private static void Choose(Control c, string entry)
		{
			TreeView tree = c as TreeView;
			if (tree != null)
			{
				TreeNodeCollection nodes = tree.Nodes;
				TreeNode node = null;
				foreach (string part in entry.Split(new string[] { tree.PathSeparator }, StringSplitOptions.None))
				{
					node = null;
					foreach (TreeNode n in nodes)
						if (String.Compare(n.Text, part, true) == 0) node = n;
					if (node == null) throw new ArgumentException("no entry " + entry + " in " + c.Name);
					nodes = node.Nodes;
				}
				tree.SelectedNode = node;
			}
			else
			{
				ListControl list = c as ListControl;
				if (list == null) throw new ArgumentException(c.Name + " is not a list");
				IList items = list is ListBox ? (IList)((ListBox)list).Items : ((ComboBox)list).Items;
				int i = 0;
				while (i < items.Count && String.Compare(list.GetItemText(items[i]), entry, true) != 0) i++;
				if (i == items.Count) throw new ArgumentException("no entry " + entry + " in " + c.Name);
				list.SelectedIndex = i;
			}
			Log("chosen: " + entry + " in " + c.Name);
		}

		/// <summary>
		/// A control of the top form by its name or its text.
		/// </summary>
		private static Control FindOnForm(string name)
		{
			Form form = TopForm();
			foreach (Control c in AllControls(form))
				if (String.Compare(c.Name, name, true) == 0) return c;
			// a designer field of the form (VB keeps a WithEvents one behind a property)
			BindingFlags flags = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.IgnoreCase;
			PropertyInfo p = form.GetType().GetProperty(name, flags);
			FieldInfo f = form.GetType().GetField(name, flags);
			Control member = (p != null && p.GetIndexParameters().Length == 0 ? p.GetValue(form, null) : f != null ? f.GetValue(form) : null) as Control;
			if (member != null) return member;
			foreach (Control c in AllControls(form))
				if (Same(c.Text, name)) return c;
			throw new ArgumentException("no control " + name + " on \"" + form.Text + "\"");
		}

		private static ArrayList AllControls(Control parent)
		{
			ArrayList all = new ArrayList();
			foreach (Control c in parent.Controls)
			{
				all.Add(c);
				all.AddRange(AllControls(c));
			}
			return all;
		}
	}
}
