/*
 * Keeps the add-in module's state and carries it through the host's IDTExtensibility2 calls.
 * OnConnection stores the host and COMAddIn objects and identifies the host. It then reads the
 * start mode, calls Install for every host but Access, and advises the event sinks of the host.
 * OnStartupComplete brings up the first Outlook explorer or the task panes and raises
 * AddinStartupComplete. OnBeginShutdown and OnDisconnection save Outlook bar positions, remove the
 * sinks and delete temporary bars and controls. All of these share the bars in cmdByIndex and the
 * registry key built from applicationType and progID.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Extensibility;

namespace ObroVik.MSO
{
	/// <summary>
	/// The module's state, its start and end as the host drives them (IDTExtensibility2), and the
	/// helpers the other parts call.
	/// </summary>
	public partial class OBDELIXAddinModule : System.ComponentModel.Component, IDTExtensibility2,
		ICustomTaskPaneConsumer, IRibbonExtensibility, IFormRegionStartup,
		UCOMIConnectionPointContainer, UCOMIEnumConnectionPoints
	{
		#region Fields

		private string addinName = String.Empty;
		private string description = String.Empty;
		private bool displayAlerts = true;
		private OBDELIXLoadBehavior loadBehavior = OBDELIXLoadBehavior.lbLoadAtStartup | OBDELIXLoadBehavior.lbConnected;
		private OBDELIXOfficeHostApp obdelixHostAppSet = OBDELIXOfficeHostApp.ohaUnknown;
		private bool registerForAllUsers = false;
		private string shimProgID = String.Empty;
		private string progID = String.Empty;
		private string pageProgID = String.Empty;
		private string pageTitle = String.Empty;
		private string pageType = String.Empty;
		private Control pageControl = null;
		private ImageList imageList = null;
		private OBDELIXRibbons startFromScratch = OBDELIXRibbons.msrNone;
		private string ribbonNamespace = String.Empty;
		private bool insureCommandBarsSaved = true;
		private OfficeColorScheme msoColorScheme = OfficeColorScheme.Unknown;

		private object applicationObject = null;
		private object comAddinObj = null;
		private string applicationName = String.Empty;
		/// <summary>
		/// Set by SetHostApplication. While it stays ohaUnknown, OnConnection stops before
		/// installing anything and UninstallControls does nothing.
		/// </summary>
		private OBDELIXOfficeHostApp applicationType = OBDELIXOfficeHostApp.ohaUnknown;
		private string hostVersion = String.Empty;
		private bool isRibbonPresent = false;
		/// <summary>
		/// Cast straight from ext_ConnectMode, so the two enums share numeric values;
		/// obdelix_cm_External makes ReadStartMode choose smExternal.
		/// </summary>
		private OBDELIXConnectMode connectMode = OBDELIXConnectMode.obdelix_cm_AfterStartup;
		private OBDELIXDisconnectMode disconnectMode = OBDELIXDisconnectMode.obdelix_dm_HostShutdown;
		/// <summary>
		/// ReadStartMode overwrites this default; WriteStartMode writes to the registry only while
		/// the value is still smFirstStart.
		/// </summary>
		private OBDELIXStartMode startMode = OBDELIXStartMode.smFirstStart;
		/// <summary>
		/// Raised by one on each OnStartupComplete call.
		/// </summary>
		private int startupCompleteCounter = 0;

		private IContainer obdelixComponents = null;
		private _ICommandBars icmdBars = null;
		/// <summary>
		/// Holds the module's bars in key order. OnDisconnection, UninstallControls and the
		/// bar-position helpers walk GetValueList and skip, through "as", any value that is not the
		/// bar type they want.
		/// </summary>
		private SortedList cmdByIndex = new SortedList();
		private SortedList crlByTag = new SortedList();
		private SortedList builtInByTag = new SortedList();
		private SortedList shortcutByIndex = new SortedList();
		private SortedList crlByShortcut = new SortedList();
		/// <summary>
		/// Event components keyed by name, such as "Microsoft Excel Events". A name that is absent
		/// gives null from the non-generic SortedList indexer, and that null is passed on to
		/// ConnectTo.
		/// </summary>
		private SortedList evtByName = new SortedList();
		private ArrayList explorerList = new ArrayList();
		private ArrayList inspectorList = new ArrayList();
		/// <summary>
		/// Has one slot per member of OBDELIXOfficeHostApp, because every member of an enum is a
		/// public static field.
		/// </summary>
		private Type[] obdelixControlAdapterClasses =
			new Type[typeof(OBDELIXOfficeHostApp).GetFields(BindingFlags.Public | BindingFlags.Static).Length];
		private OBDELIXAddinAdditionalModuleCollection modules;
		private OBDELIXOlFolderPageCollection folderPages;
		private OBDELIXTaskPaneCollection taskPanes;

		private bool handleShortcuts = false;
		/// <summary>
		/// Handle of the installed window hook; 0 means none, and Dispose unhooks only a nonzero
		/// handle.
		/// </summary>
		private int hostWndHook = 0;
		private InternalMessaging nativeWindow = null;
		private string nativeCaption = String.Empty;
		private Win32.KeyboardHookProc keyboardProc = null;
		private Win32.SendAsyncProc sendAsyncProc = null;
		/// <summary>
		/// Stays -1 until OnConnection registers the message while shortcut handling is on.
		/// </summary>
		internal int WM_MSO_BROADCASTCHANGE = -1;

		private ConnectionPointCollection connPoints = new ConnectionPointCollection();
		private int currentConnection = -1;

		private ICTPFactory ctpFactory = null;
		private bool ctpFactoryCreated = false;
		private bool showWindowsInTaskbar = false;
		private IRibbonUI ribbonUI = null;
		private SortedList allRibbonControls = new SortedList();
		private ArrayList msoRibbonIds = new ArrayList();

		// Access has no events of its own: a timer watches the current database and object.
		private Timer accessTimer = null;
		private bool timerLocked = false;
		private bool dbLoaded = false;
		private string dbFullName = String.Empty;
		private string currentObjectName = null;
		private OBDELIXAcObjectType currentObjectType = OBDELIXAcObjectType.obdelixAcDefault;
		private OBDELIXAcObjectState currentObjectState = OBDELIXAcObjectState.acObjStateDefault;

		// The host's event sinks that OnConnection advises.
		private OlApplicationEvents_BaseLogic olApplicationEvents = null;
		private OlExplorersEvents_SinkHelper olExplorersEvents = null;
		private OlInspectorsEvents_SinkHelper olInspectorsEvents = null;
		private OlNameSpaceEvents_SinkHelper olNameSpaceEvents = null;
		private WordApplicationEvents_BaseLogic wordEvents = null;
		private ExcelApplicationEvents_SinkHelper excelEvents = null;
		private PowerPointApplicationEvents_SinkHelper powerPointEvents = null;
		private ProjectApplicationEvents_BaseLogic projectEvents = null;
		private VisioApplicationEvents_SinkHelper visioEvents = null;
		private MapPointApplicationEvents_SinkHelper mapPointEvents = null;
		private PublisherApplicationEvents_SinkHelper publisherEvents = null;
		private FrontPageApplicationEvents_SinkHelper frontPageEvents = null;
		private InfoPathApplicationEvents_SinkHelper infoPathEvents = null;

		// Event fields the other parts raise.
		private EventHandler addinStartupComplete = null;
		private EventHandler addinBeginShutdown = null;
		private OBDELIXError_EventHandler onError = null;
		private EventHandler<OBDELIXSendMessageEventArgs> onSendMessage = null;
		private EventHandler<OfficeColorScheme> officeColorSchemeChanged = null;
		private EventHandler<string> onRibbonBeforeCreate = null;
		private EventHandler<OBDELIXRibbonBeforeLoadEventArgs> onRibbonBeforeLoad = null;
		private EventHandler<IRibbonUI> onRibbonLoaded = null;

		#endregion

		/// <summary>
		/// Each collection receives the module as its owner when it is created, so it can use the
		/// module from the start.
		/// </summary>
		public OBDELIXAddinModule()
		{
			modules = new OBDELIXAddinAdditionalModuleCollection(this);
			folderPages = new OBDELIXOlFolderPageCollection(this);
			taskPanes = new OBDELIXTaskPaneCollection(this);
		}

		/// <summary>
		/// Order matters: RemoveHostConnections stops the Access timer and unadvises the sinks
		/// before the hook and the message window are released.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				RemoveHostConnections();
				if (hostWndHook != 0)
				{
					// A failed unhook is ignored and the handle is still zeroed, so a second
					// Dispose does not try to unhook again.
					try { Win32.UnhookWindowsHookEx(hostWndHook); } catch { }
					hostWndHook = 0;
				}
				if (nativeWindow != null)
				{
					nativeWindow.Dispose();
					nativeWindow = null;
				}
				// The static is cleared only while it still points at this module, so a different
				// module that took it over keeps it.
				if (CurrentInstance == this)
					CurrentInstance = null;
			}
			base.Dispose(disposing);
		}

		#region Events

		/// <summary>
		/// The custom accessors keep handlers in private fields, so the lifecycle methods can test
		/// them for null and invoke them directly. An exception from a handler is wrapped by
		/// OBDELIXExternalException.Wrap and given to DoError.
		/// </summary>
		[Description("Occurs when the host has finished loading its add-ins.")]
		public event EventHandler AddinStartupComplete
		{
			add { addinStartupComplete += value; }
			remove { addinStartupComplete -= value; }
		}

		[Description("Occurs when the host begins to shut down.")]
		public event EventHandler AddinBeginShutdown
		{
			add { addinBeginShutdown += value; }
			remove { addinBeginShutdown -= value; }
		}

		[Description("Occurs when the add-in or the library fires an exception; set Handled to show no dialog.")]
		public event OBDELIXError_EventHandler OnError
		{
			add { onError += value; }
			remove { onError -= value; }
		}

		[Description("Occurs when a message above WM_USER reaches the add-in's message window (see SendMessage).")]
		public event EventHandler<OBDELIXSendMessageEventArgs> OnSendMessage
		{
			add { onSendMessage += value; }
			remove { onSendMessage -= value; }
		}

		[Description("Occurs when the Office 2007 color scheme changes.")]
		public event EventHandler<OfficeColorScheme> OfficeColorSchemeChanged
		{
			add { officeColorSchemeChanged += value; }
			remove { officeColorSchemeChanged -= value; }
		}

		[Description("Occurs before the add-in writes the ribbon XML for a ribbon ID.")]
		public event EventHandler<string> OnRibbonBeforeCreate
		{
			add { onRibbonBeforeCreate += value; }
			remove { onRibbonBeforeCreate -= value; }
		}

		[Description("Occurs after the ribbon XML is written; the handler may replace it.")]
		public event EventHandler<OBDELIXRibbonBeforeLoadEventArgs> OnRibbonBeforeLoad
		{
			add { onRibbonBeforeLoad += value; }
			remove { onRibbonBeforeLoad -= value; }
		}

		[Description("Occurs when the host has loaded the add-in's ribbon.")]
		public event EventHandler<IRibbonUI> OnRibbonLoaded
		{
			add { onRibbonLoaded += value; }
			remove { onRibbonLoaded -= value; }
		}

		#endregion

		/// <summary>
		/// Null until set elsewhere; AddCustomTaskPanes and OnStartupComplete create no panes while
		/// it is null.
		/// </summary>
		internal ICTPFactory CTPFactory
		{
			get { return ctpFactory; }
		}

		#region IDTExtensibility2

		/// <summary>
		/// The host hands in itself and the add-in's COMAddIn object. The module recognises the
		/// host, installs the bars and controls its components describe, and advises the sinks of
		/// the host's events, which reach the event components Install registered.
		/// </summary>
		void IDTExtensibility2.OnConnection(object application, ext_ConnectMode connectMode, object addInInst, ref Array custom)
		{
			// Set before anything that can fail, so CurrentInstance points here even when the host
			// turns out to be unknown.
			CurrentInstance = this;
			this.applicationObject = application;
			this.comAddinObj = addInInst;
			this.connectMode = (OBDELIXConnectMode)connectMode;
			this.progID = GetProgID();
			try
			{
				// Everything from here on runs inside the try, so any failure goes to DoError and
				// no exception reaches the host.
				this.obdelixComponents = GetContainer();
				SetHostApplication();
				// For an unknown host nothing is installed and no sinks are advised.
				if (applicationType == OBDELIXOfficeHostApp.ohaUnknown)
					return;
				ReadStartMode();
				if (handleShortcuts)
				{
					// RegisterWindowMessage gives the numeric id for the named message. A failure
					// here goes to DoError, and the rest of OnConnection still runs.
					try
					{
						WM_MSO_BROADCASTCHANGE = Win32.RegisterWindowMessage("MSO_BROADCASTCHANGE");
						handleShortcuts = false;
						HandleShortcuts = true;
					}
					catch (Exception e) { DoError(this, e); }
				}
				// Each connection point gets a factory that wraps a client's sink in the matching
				// sink class.
				CreateConnectionPoint(Consts.OBDELIXOfficeToolsID, new ConnectionFactory(CreateOfficeToolsSink));
				CreateConnectionPoint(Consts.OBDELIXExtensionsID, new ConnectionFactory(CreateExtensionsSink));
				// Access gets no Install here; ConnectHostEvents starts its polling timer instead.
				if (applicationType != OBDELIXOfficeHostApp.ohaAccess)
					Install();
				// Runs after Install because it reads the event components from evtByName.
				ConnectHostEvents();
			}
			catch (Exception e)
			{
				DoError(this, e);
			}
		}

		/// <summary>
		/// Nothing happens when the host's add-in list changes.
		/// </summary>
		void IDTExtensibility2.OnAddInsUpdate(ref Array custom)
		{
		}

		/// <summary>
		/// In Outlook the open explorer is activated, so that its bars appear; then
		/// AddinStartupComplete is raised.
		/// </summary>
		void IDTExtensibility2.OnStartupComplete(ref Array custom)
		{
			startupCompleteCounter++;
			try
			{
				// olExplorersEvents is set only when ConnectHostEvents ran for Outlook, so a
				// connection that failed earlier skips this branch.
				if (applicationType == OBDELIXOfficeHostApp.ohaOutlook && olExplorersEvents != null)
				{
					object explorer = null;
					try
					{
						// Late-bound call; if it throws or returns null, no explorer is set up
						// now.
						explorer = applicationObject.GetType().InvokeMember("ActiveExplorer", BindingFlags.InvokeMethod, null, applicationObject, null);
					}
					catch { }
					if (explorer != null)
						olExplorersEvents.DoNewExplorer(null, explorer);
				}
				else if (ctpFactory != null)
					AddCustomTaskPanes(null, String.Empty);
				// Inside the try and after the setup steps, so an exception above leaves
				// FIRSTSTART in place for the next start.
				WriteStartMode();
			}
			catch (Exception e)
			{
				DoError(this, e);
			}
			// Raised outside the try, so handlers run even when the setup above failed.
			if (addinStartupComplete != null)
				try
				{
					addinStartupComplete(this, EventArgs.Empty);
				}
				catch (Exception e)
				{
					DoError(this, OBDELIXExternalException.Wrap(e));
				}
		}

		void IDTExtensibility2.OnBeginShutdown(ref Array custom)
		{
			// Handlers run first, while the bars and host objects are all still in place.
			if (addinBeginShutdown != null)
				try
				{
					addinBeginShutdown(this, EventArgs.Empty);
				}
				catch (Exception e)
				{
					DoError(this, OBDELIXExternalException.Wrap(e));
				}
			// Explorer bar positions are saved here, before OnDisconnection deletes the temporary
			// bars.
			if (applicationType == OBDELIXOfficeHostApp.ohaOutlook)
				try { SaveExplCommandBars(); }
				catch (Exception e) { DoError(this, e); }
		}

		/// <summary>
		/// Records why the host disconnects, removes the sinks and deletes the temporary bars and
		/// controls from the host; when the user unloads the add-in, the Outlook Bar shortcuts go too.
		/// </summary>
		void IDTExtensibility2.OnDisconnection(ext_DisconnectMode removeMode, ref Array custom)
		{
			// Cast straight from ext_DisconnectMode, like connectMode in OnConnection.
			this.disconnectMode = (OBDELIXDisconnectMode)removeMode;
			try
			{
				// Sinks go first, so no host event arrives while the bars are being taken apart.
				RemoveHostConnections();
				// Every OBDELIXOlBarShortcutManager in the container is uninstalled, whatever the
				// disconnect mode.
				if (obdelixComponents != null)
					foreach (IComponent comp in obdelixComponents.Components)
						if (comp is OBDELIXOlBarShortcutManager)
							(comp as OBDELIXOlBarShortcutManager).Uninstall();
				foreach (object obj in cmdByIndex.GetValueList())
				{
					OBDELIXCommandBar bar = obj as OBDELIXCommandBar;
					// A bar never connected to the host has nothing to delete.
					if (bar == null || !bar._IsConnected) continue;
					// A temporary bar of the add-in's own is deleted as a whole, and its controls
					// only drop their references because they go with the bar. A permanent or
					// built-in bar stays and loses only its temporary controls.
					if (bar.Temporary && !bar.BuiltIn)
					{
						try { (bar.CommandBarObj as ICommandBar).Delete(); } catch { }
						DisconnectControls(bar.Controls);
					}
					else
						DeleteTemporaryControls(bar.Controls);
					bar.CommandBarObj = null;
				}
			}
			catch (Exception e)
			{
				DoError(this, e);
			}
			// Outside the try, so the reference to the host's CommandBars is dropped even after an
			// error.
			CommandBarsObj = null;
		}

		#endregion

		#region Start helpers

		/// <summary>
		/// Connection factory: wraps the client's sink object passed to the connection point.
		/// </summary>
		private object CreateOfficeToolsSink(object sink)
		{
			return new OBDELIXOfficeToolsSinkClass(sink);
		}

		private object CreateExtensionsSink(object sink)
		{
			return new OBDELIXExtensionsSinkClass(sink);
		}

		/// <summary>
		/// The start mode registration wrote under the add-in's key: FIRSTSTART until the add-in
		/// has once started completely; an external connection is smExternal.
		/// </summary>
		private void ReadStartMode()
		{
			// An external connection never looks at the registry.
			if (connectMode == OBDELIXConnectMode.obdelix_cm_External)
			{
				startMode = OBDELIXStartMode.smExternal;
				return;
			}
			// Used when the key, the value or a known name is missing. A missing key therefore
			// gives smStartUp, not smFirstStart.
			startMode = OBDELIXStartMode.smStartUp;
			using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.OpenKey(GetRegKey(applicationType, progID), false))
				if (key.CurrentKey != null)
				{
					// The stored name is looked up in Consts.obdelixStartModeNames, and its index
					// picks the enum field at the same position. For example, a name at index 2
					// selects the third public static field. The names array must follow the
					// enum's field order.
					int i = Array.IndexOf(Consts.obdelixStartModeNames, Convert.ToString(key.CurrentKey.GetValue("OBDELIXStartMode", String.Empty)));
					if (i >= 0)
						startMode = (OBDELIXStartMode)typeof(OBDELIXStartMode).GetFields(BindingFlags.Public | BindingFlags.Static)[i].GetValue(null);
				}
		}

		private void WriteStartMode()
		{
			// Only the first complete start writes anything. After it, the stored name is
			// smStartUp's, so the next ReadStartMode returns smStartUp.
			if (startMode != OBDELIXStartMode.smFirstStart) return;
			// Opened writable; when the key is missing nothing is written.
			using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.OpenKey(GetRegKey(applicationType, progID), true))
				if (key.CurrentKey != null)
					key.CurrentKey.SetValue("OBDELIXStartMode", Consts.obdelixStartModeNames[IndexOfStartUp(OBDELIXStartMode.smStartUp)]);
		}

		/// <summary>
		/// Advises the sinks of the host's events, each with the event component of its host.
		/// </summary>
		private void ConnectHostEvents()
		{
			// The sink helpers are chosen by the host version prefix. "9." and "10." get their own
			// helpers, and any other value, the empty string included, gets the newest ones.
			bool v9 = Globals.IndexOfOBDELIXString(hostVersion, "9.") == 0;
			bool v10 = Globals.IndexOfOBDELIXString(hostVersion, "10.") == 0;
			switch (applicationType)
			{
				case OBDELIXOfficeHostApp.ohaOutlook:
					// The same event component is handed to all four Outlook sinks.
					object events = evtByName["Microsoft Outlook Events"];
					if (v9)
						olApplicationEvents = new OlApplicationEvents_SinkHelper(this, hostVersion);
					else if (v10)
						olApplicationEvents = new OlApplicationEvents_10_SinkHelper(this, hostVersion);
					else
						olApplicationEvents = new OlApplicationEvents_11_SinkHelper(this, hostVersion);
					olApplicationEvents.ConnectTo(applicationObject, events);
					olExplorersEvents = new OlExplorersEvents_SinkHelper(this);
					olExplorersEvents.ConnectTo(applicationObject, events);
					olInspectorsEvents = new OlInspectorsEvents_SinkHelper(this);
					olInspectorsEvents.ConnectTo(applicationObject, events);
					olNameSpaceEvents = new OlNameSpaceEvents_SinkHelper(this);
					olNameSpaceEvents.ConnectTo(applicationObject, events);
					break;
				case OBDELIXOfficeHostApp.ohaWord:
					if (v9)
						wordEvents = new WordApplicationEvents2_SinkHelper(this);
					else if (v10)
						wordEvents = new WordApplicationEvents3_SinkHelper(this);
					else
						wordEvents = new WordApplicationEvents4_SinkHelper(this);
					wordEvents.ConnectTo(applicationObject, evtByName["Microsoft Word Events"]);
					break;
				case OBDELIXOfficeHostApp.ohaExcel:
					excelEvents = new ExcelApplicationEvents_SinkHelper(this);
					excelEvents.ConnectTo(applicationObject, evtByName["Microsoft Excel Events"]);
					break;
				case OBDELIXOfficeHostApp.ohaPowerPoint:
					powerPointEvents = new PowerPointApplicationEvents_SinkHelper(this);
					powerPointEvents.ConnectTo(applicationObject, evtByName["Microsoft PowerPoint Events"]);
					break;
				case OBDELIXOfficeHostApp.ohaProject:
					// Project has only two variants: "9." and everything else.
					if (v9)
						projectEvents = new ProjectApplicationEvents_SinkHelper(this);
					else
						projectEvents = new ProjectApplicationEvents2_SinkHelper(this);
					projectEvents.ConnectTo(applicationObject, evtByName["Microsoft Project Events"]);
					break;
				case OBDELIXOfficeHostApp.ohaVisio:
					visioEvents = new VisioApplicationEvents_SinkHelper(this);
					visioEvents.ConnectTo(applicationObject, evtByName["Microsoft Visio Events"]);
					break;
				case OBDELIXOfficeHostApp.ohaMapPoint:
					mapPointEvents = new MapPointApplicationEvents_SinkHelper(this);
					mapPointEvents.ConnectTo(applicationObject, evtByName["Microsoft MapPoint Events"]);
					break;
				case OBDELIXOfficeHostApp.ohaPublisher:
					publisherEvents = new PublisherApplicationEvents_SinkHelper(this);
					publisherEvents.ConnectTo(applicationObject, evtByName["Microsoft Publisher Events"]);
					break;
				case OBDELIXOfficeHostApp.ohaFrontPage:
					frontPageEvents = new FrontPageApplicationEvents_SinkHelper(this);
					frontPageEvents.ConnectTo(applicationObject, evtByName["Microsoft FrontPage Events"]);
					break;
				case OBDELIXOfficeHostApp.ohaInfoPath:
					infoPathEvents = new InfoPathApplicationEvents_SinkHelper(this);
					infoPathEvents.ConnectTo(applicationObject, evtByName["Microsoft InfoPath Events"]);
					break;
				case OBDELIXOfficeHostApp.ohaAccess:
					// AccessTick installs once a database is open.
					accessTimer = new Timer();
					// Polls every 500 ms on the UI thread, because a WinForms Timer ticks through
					// the message loop.
					accessTimer.Interval = 500;
					accessTimer.Tick += new EventHandler(AccessTick);
					accessTimer.Start();
					break;
			}
		}

		private void RemoveHostConnections()
		{
			// The timer is stopped first, so no tick runs while the sinks are being removed.
			if (accessTimer != null) { accessTimer.Stop(); accessTimer.Dispose(); accessTimer = null; }
			// Each sink is unadvised, disposed and nulled, so a second call (Dispose after
			// OnDisconnection) finds nothing left to do.
			if (olInspectorsEvents != null) { olInspectorsEvents.RemoveConnection(); olInspectorsEvents.Dispose(); olInspectorsEvents = null; }
			if (olExplorersEvents != null) { olExplorersEvents.RemoveConnection(); olExplorersEvents.Dispose(); olExplorersEvents = null; }
			if (olNameSpaceEvents != null) { olNameSpaceEvents.RemoveConnection(); olNameSpaceEvents.Dispose(); olNameSpaceEvents = null; }
			if (olApplicationEvents != null) { olApplicationEvents.RemoveConnection(); olApplicationEvents.Dispose(); olApplicationEvents = null; }
			if (wordEvents != null) { wordEvents.RemoveConnection(); wordEvents.Dispose(); wordEvents = null; }
			if (excelEvents != null) { excelEvents.RemoveConnection(); excelEvents.Dispose(); excelEvents = null; }
			if (powerPointEvents != null) { powerPointEvents.RemoveConnection(); powerPointEvents.Dispose(); powerPointEvents = null; }
			if (projectEvents != null) { projectEvents.RemoveConnection(); projectEvents.Dispose(); projectEvents = null; }
			if (visioEvents != null) { visioEvents.RemoveConnection(); visioEvents.Dispose(); visioEvents = null; }
			if (mapPointEvents != null) { mapPointEvents.RemoveConnection(); mapPointEvents.Dispose(); mapPointEvents = null; }
			if (publisherEvents != null) { publisherEvents.RemoveConnection(); publisherEvents.Dispose(); publisherEvents = null; }
			if (frontPageEvents != null) { frontPageEvents.RemoveConnection(); frontPageEvents.Dispose(); frontPageEvents = null; }
			if (infoPathEvents != null) { infoPathEvents.RemoveConnection(); infoPathEvents.Dispose(); infoPathEvents = null; }
		}

		private void DeleteTemporaryControls(OBDELIXBaseControlCollection controls)
		{
			// Controls not connected are skipped without recursion; everything visited has its
			// host reference cleared.
			for (int i = 0; i < controls.Count; i++)
			{
				OBDELIXCommandBarControl control = controls[i];
				if (!control.IsConnected) continue;
				// Only temporary controls whose _Id is 1 are deleted from the host.
				if (control.Temporary && control._Id == 1)
				{
					try { (control.ControlObj as ICommandBarControl).Delete(Type.Missing); } catch { }
					// A deleted popup takes its children with it in the host, so they are only
					// disconnected, not deleted one by one.
					if (control is OBDELIXCommandBarPopup)
						DisconnectControls((control as OBDELIXCommandBarPopup).Controls);
				}
				else if (control is OBDELIXCommandBarPopup)
					DeleteTemporaryControls((control as OBDELIXCommandBarPopup).Controls);
				control.ControlObj = null;
			}
		}

		/// <summary>
		/// Clears host references depth-first without calling the host at all.
		/// </summary>
		private void DisconnectControls(OBDELIXBaseControlCollection controls)
		{
			for (int i = 0; i < controls.Count; i++)
			{
				if (controls[i] is OBDELIXCommandBarPopup)
					DisconnectControls((controls[i] as OBDELIXCommandBarPopup).Controls);
				controls[i].ControlObj = null;
			}
		}

		#endregion

		#region Helpers the other parts call

		/// <summary>
		/// The add-in's key under the host's add-in keys (Globals.GetRegKey).
		/// </summary>
		internal string GetRegKey(OBDELIXOfficeHostApp host, string pID)
		{
			// Thin wrapper, so the other parts build the add-in's key through the module.
			return Globals.GetRegKey(host, pID);
		}

		/// <summary>
		/// An Outlook folder's path below its store, e.g. "Personal Folders\Inbox", found by
		/// walking Parent while it is a folder (Class 2); withLeadingSlashes gives "\\Personal Folders\Inbox".
		/// </summary>
		internal string GetFullFolderName(object folder, bool withLeadingSlashes)
		{
			string result = String.Empty;
			object current = folder;
			try
			{
				// Climbs through Parent while Class is 2. For Inbox under "Personal Folders", the
				// loop gives "Inbox", then "Personal Folders\Inbox", and stops at the first parent
				// whose Class is not 2.
				while (current != null && Convert.ToInt32(current.GetType().InvokeMember("Class", BindingFlags.GetProperty, null, current, null)) == 2)
				{
					string name = Convert.ToString(current.GetType().InvokeMember("Name", BindingFlags.GetProperty, null, current, null));
					result = result == String.Empty ? name : name + "\\" + result;
					object parent = current.GetType().InvokeMember("Parent", BindingFlags.GetProperty, null, current, null);
					// Intermediate folders are released as the walk moves on; the folder passed in
					// is never released here.
					if (current != folder)
						Globals.ReleaseComObject(current);
					current = parent;
				}
			}
			catch { }
			finally
			{
				// Releases the parent that ended the loop, unless it is the folder passed in.
				if (current != null && current != folder)
					Globals.ReleaseComObject(current);
			}
			if (withLeadingSlashes && result != String.Empty)
				result = "\\\\" + result;
			return result;
		}

		/// <summary>
		/// A module type by its ProgID (or full name) in the add-in's own assembly or another one
		/// loaded, for a module whose ProgID is not registered with COM.
		/// </summary>
		private Type TryToFindInAssembly(string moduleProgID)
		{
			ArrayList assemblies = new ArrayList();
			// The add-in's own assembly is searched first, so its types win over types of the same
			// name elsewhere.
			assemblies.Add(GetType().Assembly);
			foreach (Assembly a in AppDomain.CurrentDomain.GetAssemblies())
				if (!assemblies.Contains(a))
					assemblies.Add(a);
			foreach (Assembly a in assemblies)
			{
				Type[] types;
				try { types = a.GetTypes(); }
				catch (ReflectionTypeLoadException e) { types = e.Types; }
				foreach (Type t in types)
				{
					if (t == null || !typeof(OBDELIXAddinAdditionalModule).IsAssignableFrom(t)) continue;
					// A full-name match is checked first, then every ProgIdAttribute on the type;
					// with no match in any assembly the result is null.
					if (Globals.CompareOBDELIXStrings(t.FullName, moduleProgID))
						return t;
					foreach (ProgIdAttribute attr in t.GetCustomAttributes(typeof(ProgIdAttribute), false))
						if (Globals.CompareOBDELIXStrings(attr.Value, moduleProgID))
							return t;
				}
			}
			return null;
		}

		/// <summary>
		/// Shows the controls of a bar on a built-in explorer bar only for the folder item types
		/// of the bar (a built-in bar itself is never hidden by the add-in).
		/// </summary>
		internal void ScanOlExplorerControls(int itemType, OBDELIXOlExplorerCommandBar bar, OBDELIXBaseControlCollection controls)
		{
			// An add-in bar always shows its controls. On a built-in bar they show only when the
			// bar's ItemTypes include itemType and are hidden otherwise.
			ShowControls(controls, !bar.BuiltIn || CheckOlExplorerItemTypes(bar.ItemTypes, itemType));
		}

		/// <summary>
		/// Shows the controls of a bar on a built-in inspector bar only for the item classes of the bar.
		/// </summary>
		internal void ScanOlInspectorControls(int itemClass, OBDELIXOlInspectorCommandBar bar, OBDELIXBaseControlCollection controls)
		{
			ShowControls(controls, !bar.BuiltIn || CheckOlInspectorItemTypes(bar.ItemTypes, itemClass));
		}

		private void ShowControls(OBDELIXBaseControlCollection controls, bool show)
		{
			for (int i = 0; i < controls.Count; i++)
			{
				// A connected control, popups included, is only set Visible; its children are left
				// as they are. A popup not connected is searched for connected children.
				OBDELIXCommandBarControl control = controls[i];
				if (control.IsConnected)
					try { (control.ControlObj as ICommandBarControl).Visible = show && control._Visible; } catch { }
				else if (control is OBDELIXCommandBarPopup)
					ShowControls((control as OBDELIXCommandBarPopup).Controls, show);
			}
		}

		/// <summary>
		/// Temporary explorer bars are not kept by Outlook; their place is saved under the add-in's
		/// CommandBars\Positions key (read back by Install and LoadExplCommandBars).
		/// </summary>
		internal void SaveExplCommandBars()
		{
			foreach (object obj in cmdByIndex.GetValueList())
			{
				OBDELIXOlExplorerCommandBar bar = obj as OBDELIXOlExplorerCommandBar;
				// Only temporary, connected bars of the add-in's own are saved, because Outlook
				// keeps the others itself.
				if (bar != null && bar.Temporary && bar._IsConnected && !bar.BuiltIn)
					SaveBarPosition(bar.CommandBarObj, "\\CommandBars\\Positions\\" + bar.CommandBarName);
			}
		}

		internal void LoadExplCommandBars()
		{
			foreach (object obj in cmdByIndex.GetValueList())
			{
				OBDELIXOlExplorerCommandBar bar = obj as OBDELIXOlExplorerCommandBar;
				if (bar != null && bar.Temporary && bar._IsConnected && !bar.BuiltIn)
					LoadBarPosition(bar, "\\CommandBars\\Positions\\" + bar.CommandBarName);
			}
		}

		/// <summary>
		/// As SaveExplCommandBars for the temporary inspector bars of an item class, read from the
		/// inspector's own bars.
		/// </summary>
		internal void SaveInspCommandBars(ICommandBars commandBars, int itemClass)
		{
			foreach (object obj in cmdByIndex.GetValueList())
			{
				OBDELIXOlInspectorCommandBar bar = obj as OBDELIXOlInspectorCommandBar;
				// Bars are found by name in the inspector's own CommandBars, so _IsConnected is
				// not checked; a name that fails or is missing is skipped.
				if (bar == null || !bar.Temporary) continue;
				object barObj = null;
				try { barObj = commandBars[bar.CommandBarName]; } catch { }
				if (barObj != null)
				{
					// The key has one level per item class; itemClass 43 and MyBar give
					// "\CommandBars\Positions\43\MyBar".
					SaveBarPosition(barObj, "\\CommandBars\\Positions\\" + itemClass.ToString() + "\\" + bar.CommandBarName);
					// The bar object came from the indexer and is released once its position is
					// saved.
					Globals.ReleaseComObject(barObj);
				}
			}
		}

		internal void LoadInspCommandBars(int itemClass)
		{
			foreach (object obj in cmdByIndex.GetValueList())
			{
				OBDELIXOlInspectorCommandBar bar = obj as OBDELIXOlInspectorCommandBar;
				if (bar != null && bar.Temporary && bar._IsConnected && !bar.BuiltIn)
					LoadBarPosition(bar, "\\CommandBars\\Positions\\" + itemClass.ToString() + "\\" + bar.CommandBarName);
			}
		}

		private void SaveBarPosition(object barObj, string subKey)
		{
			try
			{
				// CreateKey makes the path if it is missing. Position, Left, Top and RowIndex are
				// read late-bound and stored as ints, and any failure is ignored.
				using (OBDELIXRegistry pos = OBDELIXRegistry.CurrentUser.CreateKey(GetRegKey(applicationType, progID) + subKey))
					if (pos.CurrentKey != null)
						foreach (string name in new string[] { "Position", "Left", "Top", "RowIndex" })
							pos.CurrentKey.SetValue(name, Convert.ToInt32(barObj.GetType().InvokeMember(name, BindingFlags.GetProperty, null, barObj, null)));
			}
			catch { }
		}

		private void LoadBarPosition(OBDELIXCommandBar bar, string subKey)
		{
			using (OBDELIXRegistry pos = OBDELIXRegistry.CurrentUser.OpenKey(GetRegKey(applicationType, progID) + subKey, false))
				if (pos.CurrentKey != null)
				{
					// A missing Position keeps the bar's current one.
					bar.Position = (OBDELIXMsoBarPosition)(int)pos.CurrentKey.GetValue("Position", (int)bar.Position);
					// -1 stands for a missing value, and the property is then left as it is.
					int value = (int)pos.CurrentKey.GetValue("Left", -1);
					if (value != -1) bar.Left = value;
					value = (int)pos.CurrentKey.GetValue("Top", -1);
					if (value != -1) bar.Top = value;
					value = (int)pos.CurrentKey.GetValue("RowIndex", -1);
					if (value != -1) bar.RowIndex = value;
				}
		}

		/// <summary>
		/// Creates the panes of TaskPanes that fit the host (and, in Outlook, the kind of window)
		/// in a window that has none of them yet.
		/// </summary>
		internal void AddCustomTaskPanes(object window, string folderName)
		{
			// Does nothing until the task pane factory exists.
			if (ctpFactory == null) return;
			// An Outlook window is an explorer when it has a CurrentFolder, else an inspector.
			ADXCTPOutlookWindow outlookWindow = ADXCTPOutlookWindow.olNone;
			if (applicationType == OBDELIXOfficeHostApp.ohaOutlook && window != null)
			{
				outlookWindow = ADXCTPOutlookWindow.olInspectors;
				try
				{
					// Only the return or throw of this call matters: explorers have CurrentFolder,
					// so an exception leaves the window marked as an inspector.
					window.GetType().InvokeMember("CurrentFolder", BindingFlags.GetProperty, null, window, null);
					outlookWindow = ADXCTPOutlookWindow.olExplorers;
				}
				catch { }
			}
			foreach (OBDELIXTaskPane pane in TaskPanes)
			{
				// A pane is skipped unless its SupportedApps flags include the current host and it
				// names a control ProgID.
				if ((pane.SupportedApps & applicationType) != applicationType || pane.ControlProgID == String.Empty)
					continue;
				if (outlookWindow != ADXCTPOutlookWindow.olNone && (pane.OutlookWindows & outlookWindow) == 0)
					continue;
				// A window that already has this pane only gets it updated, so no pane is added
				// twice.
				if (window != null && pane.IsTaskPaneAdded(window))
				{
					pane.Update(window);
					continue;
				}
				try
				{
					// The pane needs its module set before CreateCTP and Connect.
					pane.AsCTP.AddinModule = this;
					// With no window, Type.Missing is passed and the factory picks its own window.
					object ctp = ctpFactory.CreateCTP(pane.ControlProgID, pane.Title, window == null ? Type.Missing : window);
					pane.Connect(ctp);
					pane.Update(window);
				}
				catch (Exception e)
				{
					// A failing pane goes to DoError and the loop goes on with the next one.
					DoError(this, e);
				}
			}
		}

		/// <summary>
		/// Word keeps a pane per document window: instances whose window has closed are dropped.
		/// </summary>
		private void FixUnusedPaneWord(OBDELIXTaskPane pane)
		{
			// Word uses the same cleanup as InfoPath.
			FixUnusedPaneInfoPath(pane);
		}

		/// <summary>
		/// A pane whose content control was disposed is unregistered from its pane component.
		/// </summary>
		internal void DoDisposeContentControl(OBDELIXTaskPane pane, OBDELIXTaskPane.OBDELIXCustomTaskPaneInstance instance)
		{
			try
			{
				// The instance is reached through its adapter interface; a failed cast or a null
				// CTP ends in the catch and goes to DoError.
				pane.RemovePaneRegistration((instance as OBDELIXTaskPane.IADXCustomTaskPaneInstanceAdapter).CTP as CustomTaskPane);
			}
			catch (Exception e)
			{
				DoError(this, e);
			}
		}

		#endregion

		#region Controls at run time

		/// <summary>
		/// Removes the add-in's bars and controls from the connected host and forgets their
		/// records under the add-in's key; unregistration calls it before the keys go.
		/// </summary>
		public virtual void UninstallControls()
		{
			// Does nothing before OnConnection has recognised a host.
			if (applicationObject == null || applicationType == OBDELIXOfficeHostApp.ohaUnknown)
				return;
			foreach (object obj in cmdByIndex.GetValueList())
			{
				OBDELIXCommandBar bar = obj as OBDELIXCommandBar;
				if (bar == null) continue;
				if (!bar._IsConnected)
					bar.CommandBarObj = FindCommandBarObj(bar.CommandBarName);
				if (!bar._IsConnected) continue;
				// The add-in's own bars are deleted whole. On built-in bars only the top-level
				// controls whose _Id is 1 are deleted, temporary or not.
				if (!bar.BuiltIn)
					try { (bar.CommandBarObj as ICommandBar).Delete(); } catch { }
				else
					DeleteControls(bar.Controls);
				DisconnectControls(bar.Controls);
				bar.CommandBarObj = null;
			}
			try
			{
				using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.OpenKey(GetRegKey(applicationType, progID), true))
					if (key.CurrentKey != null)
					{
						// Both the CommandBars subtree, saved positions included, and the Controls
						// subtree are dropped from the add-in's key. Failures are ignored.
						key.CurrentKey.DeleteSubKeyTree("CommandBars", false);
						key.CurrentKey.DeleteSubKeyTree("Controls", false);
					}
			}
			catch { }
		}

		private void DeleteControls(OBDELIXBaseControlCollection controls)
		{
			// Only this level is handled; popups are not searched.
			for (int i = 0; i < controls.Count; i++)
				if (controls[i].IsConnected && controls[i]._Id == 1)
					try { (controls[i].ControlObj as ICommandBarControl).Delete(Type.Missing); } catch { }
		}

		/// <summary>
		/// Adds a temporary control of controlType (a command bar control class) to a bar or popup
		/// the add-in holds, at the 1-based position before (0 appends); a button's clicks go to click.
		/// </summary>
		public OBDELIXCommandBarControl AddControl(object parent, Type controlType, string caption, string tag,
			int before, bool beginGroup, OBDELIXClick_EventHandler click)
		{
			OBDELIXCommandBar bar = parent as OBDELIXCommandBar;
			OBDELIXCommandBarPopup popup = parent as OBDELIXCommandBarPopup;
			// For a popup, the bar is the one that contains it. Without a connected bar there is
			// nothing to add to, and the result is null.
			if (popup != null)
				bar = popup.GetCommandBar();
			if (bar == null || !bar._IsConnected)
				return null;
			OBDELIXBaseControlCollection controls = popup != null ? (OBDELIXBaseControlCollection)popup.Controls : bar.Controls;
			OBDELIXCommandBarControl control = null;
			// An existing control with the same tag is reused, the last one if several match.
			for (int i = 0; i < controls.Count; i++)
				if (controls[i].ControlTag == tag)
					control = controls[i];
			if (control == null)
			{
				// controlType needs a public parameterless constructor; a type that is not a
				// command bar control gives null.
				control = Activator.CreateInstance(controlType) as OBDELIXCommandBarControl;
				if (control == null)
					return null;
				control.ControlTag = tag;
				control.Temporary = true;
				controls.Add(control);
				// The click handler is attached only when the control is created. Two calls with
				// tag "run" give one button and one handler.
				if (control is OBDELIXCommandBarButton && click != null)
					(control as OBDELIXCommandBarButton).Click += click;
			}
			// Caption, position and group are applied on every call, also to a control that was
			// reused.
			control.Caption = caption;
			control.Before = before;
			control.BeginGroup = beginGroup;
			// Places the control in the host through InternalAddControl and returns the same
			// instance.
			InternalAddControl(control, bar, popup, false, true);
			return control;
		}

		#endregion
	}
}
