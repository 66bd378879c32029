// Office stand-in host: the program that plays Outlook for the COM add-ins. Like an installer it
// registers an add-in assembly as regasm does and calls its [ComRegisterFunction]; like Office it
// loads the add-ins that the registry lists with LoadBehavior 3, creates each by its ProgId and
// drives IDTExtensibility2; and it carries out commands (from standard input or a script) that
// stand for what a user does, printing what happens.
using System;
using System.Collections;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Text;
using Extensibility;
using Microsoft.Office.Core;
using Microsoft.Office.Interop.Outlook;
using Microsoft.Win32;

namespace OfficeHost
{
	public partial class Host
	{
		public static Host Current;
		public static TextWriter Out = Console.Out;

		public static void Log(string line)
		{
			lock (Out)
			{
				Out.WriteLine(line);
				Out.Flush();
			}
		}

		/// <summary>
		/// Whether an optional COM argument was given (not null, Missing or DBNull).
		/// </summary>
		public static bool Given(object o)
		{
			return o != null && !(o is Missing) && !(o is DBNull);
		}

		/// <summary>
		/// An entry of a collection by its position (from 1) or, for a string, the first entry
		/// that is named so; null when there is none.
		/// </summary>
		internal static object ByIndex(IList list, object index, Predicate<object> named)
		{
			if (index is string)
			{
				foreach (object o in list)
					if (named(o)) return o;
				return null;
			}
			int i = Convert.ToInt32(index);
			return i >= 1 && i <= list.Count ? list[i - 1] : null;
		}

		/// <summary>
		/// The applications the framework serves: the key that names them in the registry, and
		/// their ProgID (as in the framework's Consts).
		/// </summary>
		private static readonly string[] keys = { "Excel", "Word", "Outlook", "PowerPoint", "Access", "MS Project", "FrontPage", "MapPoint", "Visio", "Publisher", "InfoPath" };
		private static readonly string[] progIDs = { "Excel.Application", "Word.Application", "Outlook.Application", "PowerPoint.Application", "Access.Application",
			"MSProject.Application", "FrontPage.Application", "MapPoint.Application", "Visio.Application", "Publisher.Application", "InfoPath.Application" };

		private readonly string key, progID, name, version;
		private readonly ArrayList addins = new ArrayList();
		internal readonly BarLayouts layouts;
		private bool quitting;
		internal bool started;

		/// <summary>
		/// Raised once the add-ins are disconnected, so that the message loop can end.
		/// </summary>
		public event EventHandler Quitted;

		/// <summary>
		/// Outlook's application object (null when the host presents another application).
		/// </summary>
		public Application Application { get; private set; }

		/// <summary>
		/// The application object that the add-ins get: Outlook's, or another application's.
		/// </summary>
		public EventSource HostApplication { get; private set; }

		/// <summary>
		/// A host that presents itself under the name and version given (Outlook, "11.0"; or
		/// Word, Excel ... "Microsoft Word" and the like).
		/// </summary>
		public Host(string name, string version)
		{
			Current = this;
			this.name = name;
			this.version = version;
			int i = Array.FindIndex(keys, k => name.IndexOf(k, StringComparison.OrdinalIgnoreCase) >= 0 || name.IndexOf(k.Replace("MS ", ""), StringComparison.OrdinalIgnoreCase) >= 0);
			if (i < 0)
				throw new ArgumentException("not an Office application the framework serves: " + name);
			key = keys[i];
			progID = progIDs[i];
			layouts = new BarLayouts(key.Replace(" ", ""));
			AppDomain.CurrentDomain.AssemblyResolve += FromAddinFolders;
			if (key == "Outlook")
				HostApplication = Application = new Application(name, version);
			else
				HostApplication = new OfficeApplication(name, version);
		}

		/// <summary>
		/// Registers the host the way its setup does: its ProgID with the current version and its
		/// CLSID's local server, which is how add-ins find an installed Office application.
		/// </summary>
		public void Install()
		{
			string clsid = key == "Outlook" ? "{0006F03A-0000-0000-C000-000000000046}" : new Guid(MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(progID))).ToString("B").ToUpperInvariant();
			string major = version.Split('.')[0];
			using (RegistryKey k = Registry.ClassesRoot.CreateSubKey(progID))
			{
				k.SetValue("", name);
				using (RegistryKey c = k.CreateSubKey("CLSID")) c.SetValue("", clsid);
				using (RegistryKey c = k.CreateSubKey("CurVer")) c.SetValue("", progID + "." + major);
			}
			using (RegistryKey k = Registry.ClassesRoot.CreateSubKey("CLSID\\" + clsid + "\\LocalServer32"))
				k.SetValue("", Assembly.GetExecutingAssembly().Location);
			InstallOffice12();
		}

		/// <summary>
		/// Registers the COM classes of an add-in assembly as regasm /codebase does (those with a
		/// ProgId), then calls their [ComRegisterFunction].
		/// </summary>
		public void Register(string assemblyPath)
		{
			Assembly assembly = LoadAddin(assemblyPath);
			foreach (Type t in assembly.GetExportedTypes())
			{
				ProgIdAttribute progId = (ProgIdAttribute)Attribute.GetCustomAttribute(t, typeof(ProgIdAttribute));
				if (progId == null || !t.IsClass || t.IsAbstract) continue;
				string clsid = t.GUID.ToString("B").ToUpperInvariant();
				using (RegistryKey k = Registry.ClassesRoot.CreateSubKey(progId.Value))
				{
					k.SetValue("", t.FullName);
					using (RegistryKey c = k.CreateSubKey("CLSID")) c.SetValue("", clsid);
				}
				using (RegistryKey k = Registry.ClassesRoot.CreateSubKey("CLSID\\" + clsid))
				{
					k.SetValue("", t.FullName);
					using (RegistryKey c = k.CreateSubKey("ProgId")) c.SetValue("", progId.Value);
					using (RegistryKey s = k.CreateSubKey("InprocServer32"))
					{
						s.SetValue("", "mscoree.dll");
						s.SetValue("ThreadingModel", "Both");
						s.SetValue("Class", t.FullName);
						s.SetValue("Assembly", assembly.FullName);
						s.SetValue("RuntimeVersion", assembly.ImageRuntimeVersion);
						s.SetValue("CodeBase", new Uri(assembly.Location).AbsoluteUri);
					}
				}
				Log("registered: " + progId.Value + " " + clsid);
				CallRegisterFunction(t, typeof(ComRegisterFunctionAttribute));
			}
		}

		/// <summary>
		/// Calls the add-in's [ComUnregisterFunction] and removes what Register wrote.
		/// </summary>
		public void Unregister(string assemblyPath)
		{
			Assembly assembly = LoadAddin(assemblyPath);
			foreach (Type t in assembly.GetExportedTypes())
			{
				ProgIdAttribute progId = (ProgIdAttribute)Attribute.GetCustomAttribute(t, typeof(ProgIdAttribute));
				if (progId == null || !t.IsClass || t.IsAbstract) continue;
				Hashtable bars = new Hashtable(StringComparer.OrdinalIgnoreCase), tags = new Hashtable(StringComparer.OrdinalIgnoreCase);
				Records(bars, tags);
				CallRegisterFunction(t, typeof(ComUnregisterFunctionAttribute));
				Hashtable barsLeft = new Hashtable(StringComparer.OrdinalIgnoreCase), tagsLeft = new Hashtable(StringComparer.OrdinalIgnoreCase);
				Records(barsLeft, tagsLeft);
				foreach (string name in barsLeft.Keys) bars.Remove(name);
				foreach (string tag in tagsLeft.Keys) tags.Remove(tag);
				// the bars and controls whose records the add-in removed go with it
				layouts.Forget(bars, tags);
				Registry.ClassesRoot.DeleteSubKeyTree(progId.Value, false);
				Registry.ClassesRoot.DeleteSubKeyTree("CLSID\\" + t.GUID.ToString("B").ToUpperInvariant(), false);
				Log("unregistered: " + progId.Value);
			}
		}

		/// <summary>
		/// The bars (by name) and controls (by tag) that the add-ins record under their AddIns keys.
		/// </summary>
		private void Records(Hashtable bars, Hashtable tags)
		{
			using (RegistryKey list = Registry.CurrentUser.OpenSubKey(AddInsKey))
				if (list != null)
					foreach (string addin in list.GetSubKeyNames())
					{
						using (RegistryKey k = list.OpenSubKey(addin + "\\CommandBars"))
							if (k != null)
								foreach (string tag in k.GetSubKeyNames())
									using (RegistryKey bar = k.OpenSubKey(tag))
										bars[Convert.ToString(bar.GetValue("", ""))] = true;
						using (RegistryKey k = list.OpenSubKey(addin + "\\Controls"))
							if (k != null)
								foreach (string tag in k.GetSubKeyNames()) tags[tag] = true;
					}
		}

		private string AddInsKey
		{
			get { return (key == "MapPoint" || key == "Visio" ? "Software\\Microsoft\\" : "Software\\Microsoft\\Office\\") + key + "\\AddIns"; }
		}

		private readonly ArrayList addinFolders = new ArrayList();

		/// <summary>
		/// An assembly that an add-in needs and the host's folder lacks comes from an add-in's own
		/// folder, as COM's loading of the add-in from its code base finds it there.
		/// </summary>
		private Assembly FromAddinFolders(object sender, ResolveEventArgs e)
		{
			string file = new AssemblyName(e.Name).Name + ".dll";
			foreach (string folder in addinFolders)
				if (File.Exists(Path.Combine(folder, file)))
					return Assembly.LoadFrom(Path.Combine(folder, file));
			return null;
		}

		private Assembly LoadAddin(string path)
		{
			string folder = Path.GetDirectoryName(Path.GetFullPath(path));
			if (!addinFolders.Contains(folder)) addinFolders.Add(folder);
			return Assembly.LoadFrom(Path.GetFullPath(path));
		}

		private static void CallRegisterFunction(Type t, Type attribute)
		{
			for (Type c = t; c != null; c = c.BaseType)
				foreach (MethodInfo m in c.GetMethods(BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
					if (m.IsDefined(attribute, false))
					{
						// as regasm: the type, or for a string parameter the class's registry key
						m.Invoke(null, new object[] { m.GetParameters()[0].ParameterType == typeof(string) ? (object)("HKEY_CLASSES_ROOT\\CLSID\\" + t.GUID.ToString("B").ToUpperInvariant()) : t });
						return;
					}
		}

		/// <summary>
		/// Starts as Office does: opens the explorer, connects every add-in that the registry lists
		/// with LoadBehavior 3 (OnConnection, OnAddInsUpdate), then calls OnStartupComplete. With
		/// ProgIds given, only those of them are connected (for a test that must not load the
		/// add-ins other runs left registered).
		/// </summary>
		public void Start(params string[] only)
		{
			started = true;
			Log(name + " " + version + " started");
			if (Application != null)
				Application.Explorers.Add(Application.Session.GetDefaultFolder(OlDefaultFolders.olFolderInbox)).Activate();
			Hashtable tried = new Hashtable(StringComparer.OrdinalIgnoreCase);
			foreach (RegistryKey root in new RegistryKey[] { Registry.CurrentUser, Registry.LocalMachine })
				using (RegistryKey list = root.OpenSubKey(AddInsKey))
					if (list != null)
						foreach (string progId in list.GetSubKeyNames())
							using (RegistryKey k = list.OpenSubKey(progId))
								if (Convert.ToInt32(k.GetValue("LoadBehavior", 0)) == 3 && !tried.ContainsKey(progId)
									&& (only.Length == 0 || Array.Exists(only, p => String.Compare(p, progId, true) == 0)))
								{
									tried[progId] = true;
									Connect(progId, Convert.ToString(k.GetValue("Description", "")));
								}
			ConnectAutomationAddIns();
			Array custom = new object[0];
			foreach (COMAddIn addin in addins)
				try
				{
					((IDTExtensibility2)addin.Object).OnStartupComplete(ref custom);
					ReportAdded();
					Log("add-in started: " + addin.ProgId);
				}
				catch (Exception e)
				{
					Log("add-in failed in OnStartupComplete: " + addin.ProgId + ": " + Message(e));
				}
			if (Application == null) ((OfficeApplication)HostApplication).Activate();
		}

		/// <summary>
		/// Creates the add-in by its ProgId (ProgId, CLSID, InprocServer32's code base and class)
		/// and connects it.
		/// </summary>
		private void Connect(string progId, string description)
		{
			string clsid = null;
			using (RegistryKey k = Registry.ClassesRoot.OpenSubKey(progId + "\\CLSID"))
				if (k != null) clsid = Convert.ToString(k.GetValue(""));
			// the CLSID's ProgId value keeps the ProgId's case (key names may not)
			if (clsid != null)
				using (RegistryKey k = Registry.ClassesRoot.OpenSubKey("CLSID\\" + clsid + "\\ProgId"))
					if (k != null) progId = Convert.ToString(k.GetValue("", progId));
			COMAddIn addin = new COMAddIn(progId, description);
			try
			{
				if (clsid == null)
					throw new COMException("Class not registered", unchecked((int)0x80040154));
				object instance = CreateByClsid(clsid);
				addin.Object = instance;
				Array custom = new object[0];
				((IDTExtensibility2)instance).OnConnection(HostApplication, ext_ConnectMode.ext_cm_Startup, addin, ref custom);
				Connected(addin, instance);
				addin.Connect = true;
				addins.Add(addin);
				((IDTExtensibility2)instance).OnAddInsUpdate(ref custom);
				ReportAdded();
				Log("add-in connected: " + progId);
			}
			catch (Exception e)
			{
				Log("add-in not loaded: " + progId + ": " + Message(e));
			}
		}

		/// <summary>
		/// Creates a COM class by its ProgId as Office does: the registry's CLSID, then the class.
		/// </summary>
		internal object CreateByProgId(string progId)
		{
			string clsid;
			using (RegistryKey k = Registry.ClassesRoot.OpenSubKey(progId + "\\CLSID"))
			{
				if (k == null) throw new COMException("Class not registered: " + progId, unchecked((int)0x80040154));
				clsid = Convert.ToString(k.GetValue(""));
			}
			return CreateByClsid(clsid);
		}

		/// <summary>
		/// Creates a registered COM class from the InprocServer32 code base and class that regasm
		/// wrote; the code base's folder then serves the assemblies it needs.
		/// </summary>
		private object CreateByClsid(string clsid)
		{
			using (RegistryKey s = Registry.ClassesRoot.OpenSubKey("CLSID\\" + clsid + "\\InprocServer32"))
			{
				string codeBase = Convert.ToString(s.GetValue("CodeBase", ""));
				Assembly assembly = codeBase != "" ? LoadAddin(new Uri(codeBase).LocalPath) : Assembly.Load(Convert.ToString(s.GetValue("Assembly")));
				return Activator.CreateInstance(assembly.GetType(Convert.ToString(s.GetValue("Class")), true));
			}
		}

		private readonly ArrayList added = new ArrayList();

		/// <summary>
		/// A control just added is reported once its adder has set it up (after the call or
		/// command that added it), so that the report shows its caption and tag.
		/// </summary>
		internal bool restoring;

		internal void Added(CommandBarControl c)
		{
			if (!restoring) added.Add(c);
		}

		internal void ReportAdded()
		{
			foreach (CommandBarControl c in added)
				Log("control added to " + c.parent.parent.window + " \"" + (c.parent.owner != null ? c.parent.owner.Caption.Replace("&", "") : c.parent.Name) + "\": " + c.Describe());
			added.Clear();
		}

		internal static string Message(Exception e)
		{
			while (e is TargetInvocationException && e.InnerException != null) e = e.InnerException;
			return e.GetType().Name + ": " + e.Message;
		}

		/// <summary>
		/// Ends as Outlook does: the windows close, the add-ins get OnBeginShutdown, the application
		/// its Quit event, the add-ins OnDisconnection; temporary bars go, the others are kept.
		/// </summary>
		public void Quit()
		{
			if (quitting) return;
			quitting = true;
			if (Application != null)
			{
				foreach (Inspector i in Application.Inspectors)
					i.Close(OlInspectorClose.olDiscard);
				foreach (Explorer e in Application.Explorers)
					e.Close();
			}
			else layouts.Keep(((OfficeApplication)HostApplication).CommandBars);
			Array custom = new object[0];
			foreach (COMAddIn addin in addins)
				try { ((IDTExtensibility2)addin.Object).OnBeginShutdown(ref custom); }
				catch (Exception e) { Log("add-in failed in OnBeginShutdown: " + addin.ProgId + ": " + Message(e)); }
			HostApplication.Fire("Quit");
			foreach (COMAddIn addin in addins)
				try
				{
					((IDTExtensibility2)addin.Object).OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, ref custom);
					addin.Connect = false;
					Log("add-in disconnected: " + addin.ProgId);
				}
				catch (Exception e) { Log("add-in failed in OnDisconnection: " + addin.ProgId + ": " + Message(e)); }
			layouts.Save();
			Log(name + " closed");
			if (Quitted != null) Quitted(this, EventArgs.Empty);
		}

		/// <summary>
		/// Every button in every window that carries the Tag of the one given (just that one
		/// without a Tag).
		/// </summary>
		internal ArrayList ButtonsLike(CommandBarButton button)
		{
			ArrayList found = new ArrayList();
			if (button.Tag == "")
			{
				found.Add(button);
				return found;
			}
			foreach (CommandBars bars in AllCommandBars())
				foreach (CommandBar bar in bars)
					Collect(bar, button.Tag, found);
			if (!found.Contains(button)) found.Add(button);
			return found;
		}

		private static void Collect(CommandBar bar, string tag, ArrayList found)
		{
			foreach (CommandBarControl c in bar.Controls)
			{
				if (c is CommandBarButton && c.Tag == tag && !found.Contains(c)) found.Add(c);
				if (c is CommandBarPopup) Collect(((CommandBarPopup)c).CommandBar, tag, found);
			}
		}

		private ArrayList AllCommandBars()
		{
			ArrayList all = new ArrayList();
			if (Application == null)
			{
				all.Add(((OfficeApplication)HostApplication).CommandBars);
				return all;
			}
			foreach (Explorer e in Application.Explorers) all.Add(e.CommandBars);
			foreach (Inspector i in Application.Inspectors) all.Add(i.CommandBars);
			return all;
		}

		/// <summary>
		/// What a built-in button does when no handler cancels it, for the buttons that have a
		/// command here.
		/// </summary>
		internal void BuiltInAction(CommandBarButton button)
		{
			string caption = button.Caption.Replace("&", "");
			switch (caption)
			{
				case "Reply": Execute("reply"); break;
				case "Reply to All": Execute("replyall"); break;
				case "Forward": Execute("forward"); break;
				case "Delete": Execute("delete"); break;
				case "Send": Execute("send"); break;
				case "Save": Execute("save"); break;
				case "Close": Execute("close"); break;
				case "New": case "New Mail Message": Execute("new"); break;
				case "Open":
					if (Application == null) break;
					Explorer e = Application.ActiveExplorer();
					if (e != null && e.Selection.Count > 0) ((OutlookItem)e.Selection.Item(1)).Display();
					break;
				case "Exit": Quit(); break;
			}
		}
	}
}
