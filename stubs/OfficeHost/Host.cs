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

		private readonly string key;
		private readonly ArrayList addins = new ArrayList();
		internal readonly BarLayouts layouts;
		private bool quitting;
		internal bool started;

		/// <summary>
		/// Raised once the add-ins are disconnected, so that the message loop can end.
		/// </summary>
		public event EventHandler Quitted;

		public Application Application { get; private set; }

		/// <summary>
		/// A host that presents itself under the name and version given (Outlook, "11.0").
		/// </summary>
		public Host(string name, string version)
		{
			Current = this;
			key = name.Replace("Microsoft ", "").Replace("Office ", "").Trim();
			Application = new Application(name, version);
			layouts = new BarLayouts(key);
		}

		private string ProgID { get { return key + ".Application"; } }

		/// <summary>
		/// Registers the host the way its setup does: its ProgID with the current version and its
		/// CLSID's local server, which is how add-ins find an installed Office application.
		/// </summary>
		public void Install()
		{
			string clsid = key == "Outlook" ? "{0006F03A-0000-0000-C000-000000000046}" : new Guid(MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(ProgID))).ToString("B").ToUpperInvariant();
			string major = Application.Version.Split('.')[0];
			using (RegistryKey k = Registry.ClassesRoot.CreateSubKey(ProgID))
			{
				k.SetValue("", Application.Name);
				using (RegistryKey c = k.CreateSubKey("CLSID")) c.SetValue("", clsid);
				using (RegistryKey c = k.CreateSubKey("CurVer")) c.SetValue("", ProgID + "." + major);
			}
			using (RegistryKey k = Registry.ClassesRoot.CreateSubKey("CLSID\\" + clsid + "\\LocalServer32"))
				k.SetValue("", Assembly.GetExecutingAssembly().Location);
		}

		/// <summary>
		/// Registers the COM classes of an add-in assembly as regasm /codebase does (those with a
		/// ProgId), then calls their [ComRegisterFunction].
		/// </summary>
		public void Register(string assemblyPath)
		{
			Assembly assembly = Assembly.LoadFrom(Path.GetFullPath(assemblyPath));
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
			Assembly assembly = Assembly.LoadFrom(Path.GetFullPath(assemblyPath));
			foreach (Type t in assembly.GetExportedTypes())
			{
				ProgIdAttribute progId = (ProgIdAttribute)Attribute.GetCustomAttribute(t, typeof(ProgIdAttribute));
				if (progId == null || !t.IsClass || t.IsAbstract) continue;
				CallRegisterFunction(t, typeof(ComUnregisterFunctionAttribute));
				Registry.ClassesRoot.DeleteSubKeyTree(progId.Value, false);
				Registry.ClassesRoot.DeleteSubKeyTree("CLSID\\" + t.GUID.ToString("B").ToUpperInvariant(), false);
				Log("unregistered: " + progId.Value);
			}
		}

		private static void CallRegisterFunction(Type t, Type attribute)
		{
			for (Type c = t; c != null; c = c.BaseType)
				foreach (MethodInfo m in c.GetMethods(BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
					if (m.IsDefined(attribute, false))
					{
						m.Invoke(null, new object[] { t });
						return;
					}
		}

		/// <summary>
		/// Starts as Office does: opens the explorer, connects every add-in that the registry lists
		/// with LoadBehavior 3 (OnConnection, OnAddInsUpdate), then calls OnStartupComplete.
		/// </summary>
		public void Start()
		{
			started = true;
			Log(Application.Name + " " + Application.Version + " started");
			Explorer explorer = Application.Explorers.Add(Application.Session.GetDefaultFolder(OlDefaultFolders.olFolderInbox));
			explorer.Activate();
			foreach (RegistryKey root in new RegistryKey[] { Registry.CurrentUser, Registry.LocalMachine })
				using (RegistryKey list = root.OpenSubKey("Software\\Microsoft\\Office\\" + key + "\\AddIns"))
					if (list != null)
						foreach (string progId in list.GetSubKeyNames())
							using (RegistryKey k = list.OpenSubKey(progId))
								if (Convert.ToInt32(k.GetValue("LoadBehavior", 0)) == 3 && Find(progId) == null)
									Connect(progId, Convert.ToString(k.GetValue("Description", "")));
			Array custom = new object[0];
			foreach (COMAddIn addin in addins)
				try
				{
					((IDTExtensibility2)addin.Object).OnStartupComplete(ref custom);
					Log("add-in started: " + addin.ProgId);
				}
				catch (Exception e)
				{
					Log("add-in failed in OnStartupComplete: " + addin.ProgId + ": " + Message(e));
				}
		}

		private COMAddIn Find(string progId)
		{
			foreach (COMAddIn addin in addins)
				if (String.Compare(addin.ProgId, progId, true) == 0) return addin;
			return null;
		}

		/// <summary>
		/// Creates the add-in by its ProgId (ProgId, CLSID, InprocServer32's code base and class)
		/// and connects it.
		/// </summary>
		private void Connect(string progId, string description)
		{
			COMAddIn addin = new COMAddIn(progId, description);
			try
			{
				string clsid;
				using (RegistryKey k = Registry.ClassesRoot.OpenSubKey(progId + "\\CLSID"))
					clsid = Convert.ToString(k.GetValue(""));
				object instance;
				using (RegistryKey s = Registry.ClassesRoot.OpenSubKey("CLSID\\" + clsid + "\\InprocServer32"))
				{
					string codeBase = Convert.ToString(s.GetValue("CodeBase", ""));
					Assembly assembly = codeBase != "" ? Assembly.LoadFrom(new Uri(codeBase).LocalPath) : Assembly.Load(Convert.ToString(s.GetValue("Assembly")));
					instance = Activator.CreateInstance(assembly.GetType(Convert.ToString(s.GetValue("Class")), true));
				}
				addin.Guid = clsid;
				addin.Object = instance;
				Array custom = new object[0];
				((IDTExtensibility2)instance).OnConnection(Application, ext_ConnectMode.ext_cm_Startup, addin, ref custom);
				addin.Connect = true;
				addins.Add(addin);
				((IDTExtensibility2)instance).OnAddInsUpdate(ref custom);
				Log("add-in connected: " + progId);
			}
			catch (Exception e)
			{
				Log("add-in not loaded: " + progId + ": " + Message(e));
			}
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
			foreach (Inspector i in Application.Inspectors)
				i.Close(OlInspectorClose.olDiscard);
			foreach (Explorer e in Application.Explorers)
				e.Close();
			Array custom = new object[0];
			foreach (COMAddIn addin in addins)
				try { ((IDTExtensibility2)addin.Object).OnBeginShutdown(ref custom); }
				catch (Exception e) { Log("add-in failed in OnBeginShutdown: " + addin.ProgId + ": " + Message(e)); }
			Application.Fire("Quit");
			foreach (COMAddIn addin in addins)
				try
				{
					((IDTExtensibility2)addin.Object).OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, ref custom);
					addin.Connect = false;
					Log("add-in disconnected: " + addin.ProgId);
				}
				catch (Exception e) { Log("add-in failed in OnDisconnection: " + addin.ProgId + ": " + Message(e)); }
			layouts.Save();
			Log(Application.Name + " closed");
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
					Explorer e = Application.ActiveExplorer();
					if (e != null && e.Selection.Count > 0) ((OutlookItem)e.Selection.Item(1)).Display();
					break;
				case "Exit": Quit(); break;
			}
		}
	}
}
