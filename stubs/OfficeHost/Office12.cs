// Office stand-in host: what Office 2007 (version 12) offers the add-ins beyond command bars. The
// ribbon: each add-in's customUI markup (IRibbonExtensibility.GetCustomUI, in Outlook per kind of
// inspector), whose callbacks the host calls by name as Office does, keeping their answers until
// the add-in invalidates them through the IRibbonUI it got in onLoad. Custom task panes made by the
// host's ICTPFactory: the content control is created by its ProgId, and it is disposed when the
// pane is deleted or its window closes. Outlook's form regions, shown in the inspectors of their
// message class. And Excel's automation add-ins (the OPEN values under Excel's Options key), whose
// public methods are worksheet functions.
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml;
using Extensibility;
using Microsoft.Office.Core;
using Microsoft.Office.Interop.Outlook;
using Microsoft.Win32;
using ObroVik.MSO;

namespace OfficeHost
{
	public partial class Host
	{
		private readonly ArrayList ribbons = new ArrayList();
		private readonly ArrayList panes = new ArrayList();
		private readonly ArrayList automationAddIns = new ArrayList();
		private bool inspectorsWatched;

		private int Major { get { return Int32.Parse(version.Split('.')[0]); } }

		/// <summary>
		/// The ribbons loaded (one per add-in and ribbon ID) and the task panes not yet deleted.
		/// </summary>
		public ArrayList Ribbons { get { return ribbons; } }
		public ArrayList TaskPanes { get { return panes; } }

		/// <summary>
		/// Excel creates its per-user Options key on its first run.
		/// </summary>
		internal void InstallOffice12()
		{
			if (key == "Excel")
				Registry.CurrentUser.CreateSubKey("Software\\Microsoft\\Office\\" + Major + ".0\\Excel\\Options").Close();
		}

		/// <summary>
		/// Between OnConnection and OnAddInsUpdate Office 2007 asks for the add-in's ribbon (Outlook:
		/// once an inspector of a kind opens) and hands it the task pane factory.
		/// </summary>
		internal void Connected(COMAddIn addin, object instance)
		{
			if (Major < 12) return;
			if (instance is IRibbonExtensibility && (key == "Word" || key == "Excel" || key == "PowerPoint" || key == "Access"))
				LoadRibbon(addin, "Microsoft." + key + "." + (key == "Word" ? "Document" : key == "Excel" ? "Workbook" : key == "PowerPoint" ? "Presentation" : "Database"));
			else if (key == "Outlook" && !inspectorsWatched)
			{
				inspectorsWatched = true;
				Advise(Application.Inspectors, "00063079-0000-0000-C000-000000000046", new WindowWatch(this, null));
			}
			if (instance is ICustomTaskPaneConsumer && Array.IndexOf(new string[] { "Word", "Excel", "PowerPoint", "Access", "Outlook", "InfoPath" }, key) >= 0)
			{
				if (ctpFactory == null)
				{
					ctpFactory = new CTPFactory(this);
					Quitted += delegate { DeletePanes(null); };
				}
				((ICustomTaskPaneConsumer)instance).CTPFactoryAvailable(ctpFactory);
			}
		}

		private CTPFactory ctpFactory;

		internal static void Advise(object source, string iid, object sink)
		{
			UCOMIConnectionPoint point;
			Guid guid = new Guid(iid);
			((UCOMIConnectionPointContainer)source).FindConnectionPoint(ref guid, out point);
			int cookie;
			point.Advise(sink, out cookie);
		}

		/// <summary>
		/// An Outlook inspector opens: the add-ins' ribbons for its kind of item (loaded once), then
		/// the form regions registered for its message class.
		/// </summary>
		internal void InspectorOpened(Inspector inspector)
		{
			string ribbonID = RibbonIdOf(inspector);
			foreach (COMAddIn addin in addins)
				if (addin.Object is IRibbonExtensibility && FindRibbon(addin, ribbonID) == null)
					LoadRibbon(addin, ribbonID);
			ShowFormRegions(inspector);
		}

		/// <summary>
		/// The form regions of HKCU\Software\Microsoft\Office\Outlook\FormRegions\<message class>
		/// (region name = "=ProgID" of the add-in): Outlook asks the add-in for the region's manifest and
		/// storage, then hands it the region before showing it.
		/// </summary>
		private void ShowFormRegions(Inspector inspector)
		{
			OutlookItem item = (OutlookItem)inspector.CurrentItem;
			using (RegistryKey regions = Registry.CurrentUser.OpenSubKey("Software\\Microsoft\\Office\\Outlook\\FormRegions\\" + item.MessageClass))
			{
				if (regions == null) return;
				foreach (string name in regions.GetValueNames())
					foreach (COMAddIn addin in addins)
					{
						Type startup = addin.Object.GetType().GetInterface("IFormRegionStartup");
						if (startup == null || String.Compare("=" + addin.ProgId, Convert.ToString(regions.GetValue(name)), true) != 0) continue;
						try
						{
							string manifest = Convert.ToString(startup.GetMethod("GetFormRegionManifest").Invoke(addin.Object, new object[] { name, 1033 }));
							if (manifest == "") continue;
							XmlDocument doc = new XmlDocument();
							doc.LoadXml(manifest);
							XmlNode type = doc.SelectSingleNode("//*[local-name()='formRegionType']");
							bool separate = type != null && type.InnerText != "adjoining";
							ParameterInfo[] parameters = startup.GetMethod("GetFormRegionStorage").GetParameters();
							FormRegion region = new FormRegion(inspector, item, name, RibbonIdOf(inspector).EndsWith("Read") ? 0 : 1);
							startup.GetMethod("GetFormRegionStorage").Invoke(addin.Object, new object[] { name, item, 1033,
								Enum.ToObject(parameters[3].ParameterType, region.FormRegionMode), Enum.ToObject(parameters[4].ParameterType, separate ? 0 : 1) });
							startup.GetMethod("BeforeFormRegionShow").Invoke(addin.Object, new object[] { region });
							Log("form region shown: " + name + " (" + (type != null ? type.InnerText : "adjoining") + ") in " + WindowName(inspector));
						}
						catch (Exception e)
						{
							Log("form region not shown: " + name + ": " + Message(e));
						}
					}
			}
		}

		private Ribbon FindRibbon(COMAddIn addin, string ribbonID)
		{
			foreach (Ribbon r in ribbons)
				if (r.addin == addin && r.ribbonID == ribbonID) return r;
			return null;
		}

		private void LoadRibbon(COMAddIn addin, string ribbonID)
		{
			string xml = ((IRibbonExtensibility)addin.Object).GetCustomUI(ribbonID);
			xml = xml == null ? "" : xml.TrimEnd(' ', '\r', '\n');
			if (xml == "") return;
			Ribbon ribbon = new Ribbon(addin, ribbonID, xml);
			ribbons.Add(ribbon);
			Log("ribbon loaded: " + addin.ProgId + " " + ribbonID);
			string onLoad = ribbon.Root.GetAttribute("onLoad");
			if (onLoad != "") ribbon.Call(onLoad, ribbon);
		}

		/// <summary>
		/// The Office 2007 commands: ribbon, ribbonclick, panes, pane, calc, and Outlook's outlookbar,
		/// shortcut, options, properties, ok and cancel (false for the others).
		/// </summary>
		internal bool PerformOffice12(string command, string arg, ArrayList plain, Hashtable named)
		{
			switch (command)
			{
				case "ribbon":
					foreach (Ribbon r in ribbons)
						if (arg == "" || r.ribbonID.EndsWith(arg, StringComparison.OrdinalIgnoreCase))
						{
							Log("ribbon " + r.ribbonID + " of " + r.addin.ProgId + ":");
							r.List(r.Root, "  ", RibbonContext(r));
						}
					return true;
				case "ribbonclick":
				{
					foreach (Ribbon r in ribbons)
					{
						object context = RibbonContext(r);
						if (context == null && key == "Outlook") continue;
						XmlElement e = r.Find((string)plain[0], context);
						if (e == null) continue;
						r.Click(e, plain.Count > 1 ? Rest(plain) : null, context);
						return true;
					}
					throw new ArgumentException("no ribbon control " + plain[0]);
				}
				case "panes":
					foreach (TaskPane p in panes)
						Log("task pane \"" + p.Title + "\"" + (p.Window != null ? " in " + WindowName(p.Window) : "") + ": " + (p.Visible ? "shown" : "hidden") +
							", " + p.DockPosition + ", " + p.ContentControl.GetType().Name);
					return true;
				case "pane":
				{
					// pane <title> show|hide|left|right|top|bottom: what the user does to the pane of
					// the active window
					string title = (string)plain[0], what = ((string)plain[plain.Count - 1]).ToLowerInvariant();
					object window = ActiveWindow();
					foreach (TaskPane p in panes)
						if (p.Title == title && (window == null || p.Window == null || p.Window == window))
						{
							if (what == "show" || what == "hide") p.Visible = what == "show";
							else p.DockPosition = (ADXCTPDockPosition)Enum.Parse(typeof(ADXCTPDockPosition), "ctpDockPosition" + what, true);
							return true;
						}
					throw new ArgumentException("no task pane " + title);
				}
				case "calc":
					Log("= " + Calculate(arg));
					return true;
			}
			return Application != null && (PerformOutlookBar(command, arg) || PerformPages(command, arg));
		}

		internal object ActiveWindow()
		{
			return Application != null ? Application.ActiveWindow() : ((OfficeApplication)HostApplication).ActiveWindow;
		}

		/// <summary>
		/// The window a ribbon is shown in: in Outlook the active inspector of its ribbon ID.
		/// </summary>
		private object RibbonContext(Ribbon r)
		{
			if (Application == null) return null;
			Inspector i = Application.ActiveWindow() as Inspector;
			return i != null && RibbonIdOf(i) == r.ribbonID ? i : null;
		}

		private string RibbonIdOf(Inspector inspector)
		{
			OutlookItem item = (OutlookItem)inspector.CurrentItem;
			MailItem mail = item as MailItem;
			return "Microsoft.Outlook." + (item is ContactItem ? "Contact" : mail != null && (mail.Sent || mail.ReceivedTime != DateTime.MinValue) ? "Mail.Read" : "Mail.Compose");
		}

		internal static string WindowName(object window)
		{
			if (window is Explorer) return "explorer \"" + ((Explorer)window).Caption + "\"";
			if (window is Inspector) return "inspector \"" + ((Inspector)window).Caption + "\"";
			return "window \"" + ((Window)window).Caption + "\"";
		}

		/// <summary>
		/// Excel loads the automation add-ins its Options key lists (OPEN, OPEN1 ... = /A "ProgID");
		/// one that implements IDTExtensibility2 is driven like a COM add-in.
		/// </summary>
		internal void ConnectAutomationAddIns()
		{
			if (key != "Excel") return;
			using (RegistryKey options = Registry.CurrentUser.OpenSubKey("Software\\Microsoft\\Office\\" + Major + ".0\\Excel\\Options"))
			{
				if (options == null) return;
				foreach (string value in options.GetValueNames())
				{
					Match m = Regex.Match(Convert.ToString(options.GetValue(value)), "^/A \"(.+)\"$");
					if (!value.StartsWith("OPEN", StringComparison.OrdinalIgnoreCase) || !m.Success || Loaded(m.Groups[1].Value)) continue;
					string progId = m.Groups[1].Value;
					COMAddIn addin = new COMAddIn(progId, "");
					try
					{
						addin.Object = CreateByProgId(progId);
						automationAddIns.Add(addin);
						if (addin.Object is IDTExtensibility2)
						{
							Array custom = new object[0];
							((IDTExtensibility2)addin.Object).OnConnection(HostApplication, ext_ConnectMode.ext_cm_Startup, addin, ref custom);
							addin.Connect = true;
							addins.Add(addin);
							((IDTExtensibility2)addin.Object).OnAddInsUpdate(ref custom);
						}
						Log("automation add-in loaded: " + progId);
					}
					catch (Exception e)
					{
						Log("automation add-in not loaded: " + progId + ": " + Message(e));
					}
				}
			}
		}

		private bool Loaded(string progId)
		{
			foreach (COMAddIn addin in automationAddIns)
				if (String.Compare(addin.ProgId, progId, true) == 0) return true;
			return false;
		}

		/// <summary>
		/// A worksheet formula of one function: Name(arg, ...), numbers as double, "text" as string.
		/// The function is a public method of an automation add-in.
		/// </summary>
		private object Calculate(string formula)
		{
			Match m = Regex.Match(formula.TrimStart('='), "^\\s*([\\w.]+)\\s*\\((.*)\\)\\s*$");
			if (!m.Success) throw new ArgumentException("not a formula: " + formula);
			ArrayList args = new ArrayList();
			foreach (Match a in Regex.Matches(m.Groups[2].Value, "\\s*(\"(?:[^\"]|\"\")*\"|[^,]+)\\s*(,|$)"))
			{
				string s = a.Groups[1].Value.Trim();
				if (s == "") continue;
				double d;
				args.Add(s.StartsWith("\"") ? (object)s.Substring(1, s.Length - 2).Replace("\"\"", "\"") : Double.TryParse(s, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out d) ? (object)d : s);
			}
			string name = m.Groups[1].Value;
			foreach (COMAddIn addin in automationAddIns)
				foreach (MethodInfo method in addin.Object.GetType().GetMethods(BindingFlags.Public | BindingFlags.Instance))
					if (String.Compare(method.Name, name.Substring(name.LastIndexOf('.') + 1), true) == 0 && method.GetParameters().Length == args.Count
						&& method.DeclaringType != typeof(object) && !method.IsSpecialName)
					{
						ParameterInfo[] parameters = method.GetParameters();
						object[] values = args.ToArray();
						for (int i = 0; i < values.Length; i++)
							if (parameters[i].ParameterType != typeof(object) && !parameters[i].ParameterType.IsInstanceOfType(values[i]))
								values[i] = Convert.ChangeType(values[i], parameters[i].ParameterType, System.Globalization.CultureInfo.InvariantCulture);
						try
						{
							return method.Invoke(addin.Object, values);
						}
						catch (TargetInvocationException e)
						{
							// Excel shows #VALUE! when a function fails.
							Log("function " + name + " failed: " + Message(e));
							return "#VALUE!";
						}
					}
			// Excel shows #NAME? for a function it does not know.
			return "#NAME?";
		}

		/// <summary>
		/// Office destroys the remaining panes with their windows when it closes.
		/// </summary>
		internal void DeletePanes(object window)
		{
			foreach (TaskPane p in (ArrayList)panes.Clone())
				if (window == null || p.Window == window)
					p.Destroy("closed with its window");
		}
	}

	/// <summary>
	/// A form region of an Outlook inspector, as the add-in gets it before it is shown.
	/// </summary>
	public class FormRegion
	{
		internal FormRegion(Inspector inspector, object item, string name, int mode)
		{
			Inspector = inspector;
			Item = item;
			InternalName = name;
			FormRegionMode = mode;
		}

		public Inspector Inspector { get; private set; }
		public object Item { get; private set; }
		public string InternalName { get; private set; }

		/// <summary>
		/// Read (0) or compose (1).
		/// </summary>
		public int FormRegionMode { get; private set; }
		public int Language { get { return 1033; } }
	}

	/// <summary>
	/// The main window of an application other than Outlook, where its task panes sit.
	/// </summary>
	public partial class OfficeApplication
	{
		private Window window;

		public Window ActiveWindow { get { return window ?? (window = new Window(document != null ? document.Name + " - " + name : name)); } }
	}

	public class Window
	{
		internal Window(string caption) { Caption = caption; }

		public string Caption { get; private set; }
	}

	/// <summary>
	/// Watches Outlook's windows: a new inspector gets its ribbon, a closed window loses its task panes.
	/// </summary>
	public class WindowWatch
	{
		private readonly Host host;
		private readonly object window;

		internal WindowWatch(Host host, object window)
		{
			this.host = host;
			this.window = window;
		}

		public void NewInspector(object Inspector) { host.InspectorOpened((Inspector)Inspector); }

		public void Close() { host.DeletePanes(window); }
	}

	/// <summary>
	/// One add-in's ribbon for one ribbon ID: the markup and the answers of its callbacks, kept
	/// until invalidated.
	/// </summary>
	public class Ribbon : IRibbonUI
	{
		internal const string CustomUI = "http://schemas.microsoft.com/office/2006/01/customui";
		internal readonly COMAddIn addin;
		internal readonly string ribbonID;
		private readonly XmlDocument markup = new XmlDocument();
		private readonly Hashtable answers = new Hashtable();

		internal Ribbon(COMAddIn addin, string ribbonID, string xml)
		{
			this.addin = addin;
			this.ribbonID = ribbonID;
			markup.LoadXml(xml);
			if (markup.DocumentElement.NamespaceURI != CustomUI || markup.DocumentElement.LocalName != "customUI")
				throw new XmlException("not customUI markup");
		}

		public XmlElement Root { get { return markup.DocumentElement; } }

		/// <summary>
		/// How many times the add-in invalidated the ribbon or one of its controls.
		/// </summary>
		public int Invalidations { get; private set; }

		public void Invalidate()
		{
			answers.Clear();
			Invalidations++;
			Host.Log("ribbon invalidated: " + addin.ProgId);
		}

		public void InvalidateControl(string ControlID)
		{
			foreach (string k in new ArrayList(answers.Keys))
				if (k.StartsWith(ControlID + "|")) answers.Remove(k);
			Invalidations++;
			Host.Log("ribbon control invalidated: " + ControlID);
		}

		/// <summary>
		/// The control's id as the callbacks get it (idQ without its namespace prefix).
		/// </summary>
		internal static string IdOf(XmlElement e)
		{
			string id = e.GetAttribute("id");
			if (id == "") id = e.GetAttribute("idQ");
			if (id == "") id = e.GetAttribute("idMso");
			return id.Substring(id.IndexOf(':') + 1);
		}

		internal object Call(string callback, params object[] args)
		{
			return addin.Object.GetType().InvokeMember(callback, BindingFlags.InvokeMethod, null, addin.Object, args);
		}

		/// <summary>
		/// An attribute's value: the static one, or the get callback's answer (kept until invalidated).
		/// </summary>
		public string Get(XmlElement e, string attribute, object context)
		{
			string value = e.GetAttribute(attribute);
			string callback = e.GetAttribute("get" + Char.ToUpperInvariant(attribute[0]) + attribute.Substring(1));
			if (callback == "") return value;
			string k = IdOf(e) + "|" + attribute;
			if (!answers.ContainsKey(k))
				answers[k] = Convert.ToString(Call(callback, new RibbonControl(IdOf(e), context)));
			return (string)answers[k];
		}

		internal void List(XmlElement parent, string indent, object context)
		{
			foreach (XmlNode n in parent.ChildNodes)
			{
				XmlElement e = n as XmlElement;
				if (e == null) continue;
				if (IdOf(e) == "")
				{
					Host.Log(indent + e.LocalName);
					List(e, indent + "  ", context);
					continue;
				}
				if (Get(e, "visible", context).ToLowerInvariant() == "false") continue;
				string line = indent + e.LocalName + " " + IdOf(e);
				string label = Get(e, "label", context);
				if (label != "") line += " \"" + label + "\"";
				if (Get(e, "enabled", context).ToLowerInvariant() == "false") line += " disabled";
				if (e.HasAttribute("getPressed") && Get(e, "pressed", context).ToLowerInvariant() == "true") line += " pressed";
				if (e.HasAttribute("getContent")) line += " (dynamic)";
				Host.Log(line);
				List(e, indent + "  ", context);
			}
		}

		/// <summary>
		/// A control by its id or its label.
		/// </summary>
		internal XmlElement Find(string idOrLabel, object context)
		{
			foreach (XmlElement e in markup.SelectNodes("//*[@id or @idQ or @idMso]"))
				if (IdOf(e) == idOrLabel) return e;
			foreach (XmlElement e in markup.SelectNodes("//*[@label or @getLabel]"))
				if (Get(e, "label", context).Replace("&", "") == idOrLabel) return e;
			return null;
		}

		/// <summary>
		/// What the user does to a control: a click (a toggle's or check box's turns its state, a
		/// repurposed command's may be cancelled), an item chosen in a drop-down or gallery, text
		/// entered in an edit or combo box.
		/// </summary>
		internal void Click(XmlElement e, string value, object context)
		{
			RibbonControl control = new RibbonControl(IdOf(e), context);
			if (Get(e, "enabled", context).ToLowerInvariant() == "false")
				throw new InvalidOperationException(IdOf(e) + " is disabled");
			string onAction = e.GetAttribute("onAction"), onChange = e.GetAttribute("onChange");
			string element = e.LocalName;
			Host.Log("ribbon " + element + " clicked: " + IdOf(e));
			if (e.HasAttribute("getContent"))
			{
				// a dynamic menu drops down: its content is asked for anew and takes the place of
				// the last one, so that its controls can be clicked
				while (e.HasChildNodes) e.RemoveChild(e.FirstChild);
				string xml = Convert.ToString(Call(e.GetAttribute("getContent"), control)).TrimEnd(' ', '\r', '\n');
				if (xml != "")
				{
					XmlDocument content = new XmlDocument();
					content.LoadXml(xml);
					foreach (XmlNode n in content.DocumentElement.ChildNodes)
						e.AppendChild(markup.ImportNode(n, true));
				}
				List(e, "  ", context);
			}
			else if (element == "editBox" || element == "comboBox")
				Call(onChange, control, value ?? "");
			else if (element == "dropDown" || element == "gallery")
			{
				int count = Convert.ToInt32(Call(e.GetAttribute("getItemCount"), control));
				for (int i = 0; i < count; i++)
				{
					string id = Convert.ToString(Call(e.GetAttribute("getItemID"), control, i));
					if (id == value || Convert.ToString(Call(e.GetAttribute("getItemLabel"), control, i)) == value)
					{
						Call(onAction, control, id, i);
						return;
					}
				}
				throw new ArgumentException("no item " + value + " in " + IdOf(e));
			}
			else if (element == "command" || onAction.EndsWith("Repurposed_Callback"))
			{
				object[] args = e.HasAttribute("getPressed") || onAction.StartsWith("onActionState")
					? new object[] { control, Get(e, "pressed", context).ToLowerInvariant() != "true", false }
					: new object[] { control, false };
				Call(onAction, args);
				Host.Log((bool)args[args.Length - 1] ? "built-in action cancelled: " + IdOf(e) : "built-in action done: " + IdOf(e));
			}
			else if (e.HasAttribute("getPressed") || element == "checkBox" || element == "toggleButton")
			{
				bool pressed = Get(e, "pressed", context).ToLowerInvariant() != "true";
				answers[IdOf(e) + "|pressed"] = pressed ? "True" : "False";
				Call(onAction, control, pressed);
			}
			else
				Call(onAction, control);
		}
	}

	/// <summary>
	/// The control a callback is about: its id and the window it sits in.
	/// </summary>
	public class RibbonControl : IRibbonControl
	{
		internal RibbonControl(string id, object context)
		{
			Id = id;
			Context = context;
		}

		public string Id { get; private set; }
		public object Context { get; private set; }
	}

	/// <summary>
	/// The factory Office hands to an add-in for its task panes.
	/// </summary>
	public class CTPFactory : ICTPFactory
	{
		private readonly Host host;

		internal CTPFactory(Host host)
		{
			this.host = host;
		}

		/// <summary>
		/// A pane with the control of the ProgId in the window given (the active one when Missing),
		/// hidden until shown.
		/// </summary>
		public CustomTaskPane CreateCTP(string CTPAxID, string CTPTitle, object CTPParentWindow)
		{
			object window = Host.Given(CTPParentWindow) ? CTPParentWindow : host.ActiveWindow();
			Control control = host.CreateByProgId(CTPAxID) as Control;
			if (control == null)
				throw new COMException("Not an ActiveX control: " + CTPAxID, unchecked((int)0x80004002));
			TaskPane pane = new TaskPane(host, CTPTitle, window, control);
			host.TaskPanes.Add(pane);
			// the window's second events interface fires last, after the add-ins heard Close
			if (window is EventSource)
				Host.Advise(window, window is Explorer ? "0006300F-0000-0000-C000-000000000046" : "0006302A-0000-0000-C000-000000000046", new WindowWatch(host, window));
			Host.Log("task pane created: \"" + CTPTitle + "\"" + (window != null ? " in " + Host.WindowName(window) : "") + " (" + control.GetType().Name + ")");
			return pane;
		}
	}

	/// <summary>
	/// A custom task pane: its content control in a window, shown or hidden, docked; a change the
	/// user makes raises VisibleStateChange or DockPositionStateChange.
	/// </summary>
	public class TaskPane : CustomTaskPane
	{
		private readonly Host host;
		private readonly string title;
		private readonly object window;
		private readonly Control control;
		private bool visible;
		private ADXCTPDockPosition dockPosition = ADXCTPDockPosition.ctpDockPositionRight;

		public event _CustomTaskPaneEvents_VisibleStateChangeEventHandler VisibleStateChange;
		public event _CustomTaskPaneEvents_DockPositionStateChangeEventHandler DockPositionStateChange;

		internal TaskPane(Host host, string title, object window, Control control)
		{
			this.host = host;
			this.title = title;
			this.window = window;
			this.control = control;
			control.Visible = false;
			control.CreateControl();
			Height = Width = 200;
		}

		public string Title { get { return title; } }
		public object Application { get { return host.HostApplication; } }
		public object Window { get { return window; } }
		public object ContentControl { get { return control; } }
		public int Height { get; set; }
		public int Width { get; set; }
		public ADXCTPDockPositionRestrict DockPositionRestrict { get; set; }

		public bool Visible
		{
			get { return visible; }
			set
			{
				if (value == visible) return;
				visible = value;
				control.Visible = value;
				Host.Log("task pane " + (value ? "shown" : "hidden") + ": \"" + title + "\"" + (window != null ? " in " + Host.WindowName(window) : ""));
				if (VisibleStateChange != null) VisibleStateChange(this);
			}
		}

		public ADXCTPDockPosition DockPosition
		{
			get { return dockPosition; }
			set
			{
				if (value == dockPosition) return;
				dockPosition = value;
				if (DockPositionStateChange != null) DockPositionStateChange(this);
			}
		}

		public void Delete()
		{
			Destroy("deleted");
		}

		internal void Destroy(string how)
		{
			if (!host.TaskPanes.Contains(this)) return;
			host.TaskPanes.Remove(this);
			visible = false;
			control.Dispose();
			Host.Log("task pane " + how + ": \"" + title + "\"");
		}
	}
}
