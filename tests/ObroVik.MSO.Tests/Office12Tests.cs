/*
 * Runs Office 2007 add-ins, written as COM-visible test classes, inside an OfficeHost.Host. The
 * tests build each host by application name and version, drive it through text commands, and read
 * back what it prints to a shared writer. Each add-in class builds its ribbon controls, task panes
 * and events components on its own container and records what reaches it in fields. Its static
 * Last field lets a test reach the instance the host created. Start must run before any host
 * command, and Dispose quits and unregisters the host after each test. The static counters are
 * reset by the tests that read them.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Xml;
using Microsoft.Win32;
using ObroVik.MSO;
using Xunit;

// The host-driven tests share the host's static state and the user's (emulated) registry.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace ObroVik.MSO.Tests
{
	/// <summary>
	/// The content of the test task panes, created by the host by its ProgId.
	/// </summary>
	[ComVisible(true), ProgId("ObroVikMSOTests.PaneControl"), Guid("0C5E3B7A-41D2-4F0B-8E16-7A9D2C4B5E81")]
	public class PaneControl : UserControl
	{
		/// <summary>
		/// Counts disposals across all instances. A test resets it to zero before starting the
		/// host, then expects exactly one disposal after an inspector window closes.
		/// </summary>
		public static int Disposed;

		protected override void Dispose(bool disposing)
		{
			// Only the disposing path is counted, so a finalizer run cannot raise the count.
			if (disposing) Disposed++;
			base.Dispose(disposing);
		}
	}

	/// <summary>
	/// The test add-in's page in Outlook's Options and in a folder's Properties.
	/// </summary>
	[ComVisible(true), ProgId("ObroVikMSOTests.OptionsPage"), Guid("5D2B8E47-9A13-4C6E-B7F0-3A1C9E2D4B68")]
	public class OptionsPage : OBDELIXOlPropertyPage
	{
		/// <summary>
		/// Static, so the count survives the page instance the host creates and disposes. Tests
		/// reset it to zero before use.
		/// </summary>
		public static int Applied;
		/// <summary>
		/// Set by the test on the open page before it sends OK; the Dirty handler reports it.
		/// </summary>
		public bool Changed;

		public OptionsPage()
		{
			// Answers the page's Dirty query with the current value of Changed rather than a fixed
			// value, so the test controls the page's dirty state.
			Dirty += delegate(object sender, OBDELIXDirtyEventArgs e) { e.Dirty = Changed; };
			Apply += delegate { Applied++; };
		}
	}

	/// <summary>
	/// A PowerPoint 2007 add-in: a ribbon tab with a button and a check box, a task pane that starts shown and the
	/// PowerPoint application events.
	/// </summary>
	[ComVisible(true), ProgId("ObroVikMSOTests.PowerPointAddin"), Guid("3E4A6C21-9B0D-4C57-A1F8-6D2E0B9C7F13")]
	public class PowerPointAddin : OBDELIXAddinModule
	{
		/// <summary>
		/// Set in the constructor, so it always holds the instance most recently created, which is
		/// the one the host loaded.
		/// </summary>
		public static PowerPointAddin Last;
		public int Clicks;
		public bool Checked;
		public IRibbonUI Loaded;
		public object NewPresentation;
		/// <summary>
		/// Every ribbon control, pane and events component below is created with this container,
		/// and GetContainer returns it to the base module.
		/// </summary>
		private Container components = new Container();
		public OBDELIXRibbonButton Button;
		public OBDELIXTaskPane Pane;

		public PowerPointAddin()
		{
			Last = this;
			OBDELIXRibbonTab tab = new OBDELIXRibbonTab(components);
			tab.Id = "obrovikTab";
			tab.Caption = "ObroVik";
			OBDELIXRibbonGroup group = new OBDELIXRibbonGroup(components);
			group.Id = "obrovikGroup";
			group.Caption = "Tools";
			Button = new OBDELIXRibbonButton(components);
			Button.Id = "helloButton";
			Button.Caption = "Hello";
			// Counts each click, so one ribbonclick Hello leaves Clicks at 1.
			Button.OnClick += delegate { Clicks++; };
			OBDELIXRibbonCheckBox check = new OBDELIXRibbonCheckBox(components);
			check.Id = "showCheck";
			check.Caption = "Show";
			// Stores the pressed state passed with the click; after a single click on Show the
			// test expects true.
			check.OnClick += delegate(object sender, IRibbonControl control, bool pressed) { Checked = pressed; };
			group.Controls.Add(Button);
			group.Controls.Add(check);
			tab.Controls.Add(group);
			tab.Ribbons = OBDELIXRibbons.msrPowerPointPresentation;
			OBDELIXRibbonCommand save = new OBDELIXRibbonCommand(components);
			save.IdMso = "FileSave";
			save.Ribbons = OBDELIXRibbons.msrPowerPointPresentation;
			// Repurposes the built-in FileSave command and always sets Cancel. The host then
			// reports that the built-in action was cancelled instead of performing it.
			save.OnAction += delegate(object sender, IRibbonControl control, bool pressed, OBDELIXCancelEventArgs e) { e.Cancel = true; };
			Pane = new OBDELIXTaskPane(components);
			Pane.ControlProgID = "ObroVikMSOTests.PaneControl";
			Pane.Title = "Notes";
			// Makes the pane start shown. The Word, Excel and PowerPoint tests check that the
			// host's pane is visible right after start.
			Pane.Visible = true;
			TaskPanes.Add(Pane);
			OBDELIXPowerPointAppEvents events = new OBDELIXPowerPointAppEvents(components);
			events.NewPresentation += delegate(object sender, object pres) { NewPresentation = pres; };
			AddinName = "ObroVik PowerPoint Test";
			SupportedApps = OBDELIXOfficeHostApp.ohaPowerPoint;
			// Keeps the IRibbonUI handed over at load; the test expects it to be the same object
			// as the host's only ribbon.
			OnRibbonLoaded += delegate(object sender, IRibbonUI ribbon) { Loaded = ribbon; };
		}

		public override IContainer GetContainer()
		{
			return components;
		}

		/// <summary>
		/// Called with this class's Type when the assembly is registered for COM, and handed on to
		/// the base module's registration.
		/// </summary>
		[ComRegisterFunction]
		public static void AddinRegister(Type t)
		{
			OBDELIXRegister(t);
		}

		[ComUnregisterFunction]
		public static void AddinUnregister(Type t)
		{
			OBDELIXUnregister(t);
		}
	}

	/// <summary>
	/// An Outlook add-in with a task pane in every explorer and inspector (Outlook 2007) and a
	/// group of Outlook Bar shortcuts.
	/// </summary>
	[ComVisible(true), ProgId("ObroVikMSOTests.OutlookPaneAddin"), Guid("9A7D2E15-3C48-4B6F-B0E2-51C8F4A6D392")]
	public class OutlookPaneAddin : OBDELIXAddinModule
	{
		public static OutlookPaneAddin Last;
		public object Region;
		private Container components = new Container();

		public OutlookPaneAddin()
		{
			Last = this;
			OBDELIXOlBarShortcutManager bar = new OBDELIXOlBarShortcutManager(components);
			OBDELIXOlBarGroup group = new OBDELIXOlBarGroup(components);
			group.Caption = "ObroVik";
			OBDELIXOlBarShortcut shortcut = new OBDELIXOlBarShortcut(components);
			shortcut.Caption = "Mail";
			// The target is a folder path; the Outlook Bar test expects it to resolve to the same
			// object as the session's default Inbox folder.
			shortcut.Target = "Personal Folders\\Inbox";
			group.Shortcuts.Add(shortcut);
			bar.Groups.Add(group);
			// This options page is offered in Outlook's Options; the folder page below is offered
			// only for the Inbox's Properties.
			PageProgID = "ObroVikMSOTests.OptionsPage";
			PageTitle = "ObroVik";
			OBDELIXOlFolderPage inboxPage = new OBDELIXOlFolderPage();
			inboxPage.FolderName = "Personal Folders\\Inbox";
			inboxPage.PageProgID = "ObroVikMSOTests.OptionsPage";
			inboxPage.PageTitle = "ObroVik Inbox";
			FolderPages.Add(inboxPage);
			OBDELIXOutlookAppEvents events = new OBDELIXOutlookAppEvents(components);
			events.OnGetFormRegionManifest += delegate(object sender, OBDELIXOlGetFormRegionManifestEventArgs e)
			{
				// Builds an adjoining form region manifest whose name is the requested region
				// name. For example, a request for ObroVikRegion yields
				// <name>ObroVikRegion</name>.
				e.Manifest = "<FormRegion xmlns=\"http://schemas.microsoft.com/office/outlook/12/formregion.xsd\"><name>" + e.FormRegionName + "</name><formRegionType>adjoining</formRegionType></FormRegion>";
			};
			// Keeps the last form region object shown, which the test casts to
			// OfficeHost.FormRegion.
			events.OnBeforeFormRegionShow += delegate(object sender, object formRegion) { Region = formRegion; };
			OBDELIXTaskPane pane = new OBDELIXTaskPane(components);
			pane.ControlProgID = "ObroVikMSOTests.PaneControl";
			pane.Title = "Contacts";
			TaskPanes.Add(pane);
			AddinName = "ObroVik Outlook Pane Test";
			SupportedApps = OBDELIXOfficeHostApp.ohaOutlook;
		}

		public override IContainer GetContainer()
		{
			return components;
		}

		[ComRegisterFunction]
		public static void AddinRegister(Type t)
		{
			OBDELIXRegister(t);
		}

		[ComUnregisterFunction]
		public static void AddinUnregister(Type t)
		{
			OBDELIXUnregister(t);
		}
	}

	/// <summary>
	/// A Word, Excel, InfoPath and Access 2007 add-in: a dynamic menu, a task pane that starts shown, and
	/// the InfoPath and Access events.
	/// </summary>
	[ComVisible(true), ProgId("ObroVikMSOTests.DocumentAddin"), Guid("B3F0A6D4-2E71-4C95-8D1A-6C4E9F2B7A35")]
	public class DocumentAddin : OBDELIXAddinModule
	{
		public static DocumentAddin Last;
		/// <summary>
		/// Drops counts menu openings and ItemClicks counts clicks on the menu's item.
		/// </summary>
		public int Drops, ItemClicks;
		public object InfoPathWindow;
		public ArrayList AccessEvents = new ArrayList();
		private Container components = new Container();

		public DocumentAddin()
		{
			Last = this;
			OBDELIXRibbonTab tab = new OBDELIXRibbonTab(components);
			tab.Id = "documentTab";
			tab.Caption = "Document";
			OBDELIXRibbonGroup group = new OBDELIXRibbonGroup(components);
			group.Id = "documentGroup";
			group.Caption = "Files";
			OBDELIXRibbonMenu menu = new OBDELIXRibbonMenu(components);
			menu.Id = "recentMenu";
			menu.Caption = "Recent";
			menu.Dynamic = true;
			OBDELIXRibbonButton item = new OBDELIXRibbonButton(components);
			item.Id = "recentItem";
			item.OnClick += delegate { ItemClicks++; };
			menu.Controls.Add(item);
			// Because the menu is dynamic, each opening raises OnCreate. That renames the item
			// after the running count: the second drop sets the caption to "Recent 2", which is
			// the caption the test then clicks.
			menu.OnCreate += delegate { Drops++; item.Caption = "Recent " + Drops; };
			group.Controls.Add(menu);
			tab.Controls.Add(group);
			tab.Ribbons = OBDELIXRibbons.msrWordDocument;
			OBDELIXTaskPane pane = new OBDELIXTaskPane(components);
			pane.ControlProgID = "ObroVikMSOTests.PaneControl";
			pane.Title = "Outline";
			pane.Visible = true;
			// Limits this pane to Word and Excel, which is narrower than the module's four
			// applications.
			pane.SupportedApps = OBDELIXOfficeHostApp.ohaWord | OBDELIXOfficeHostApp.ohaExcel;
			TaskPanes.Add(pane);
			OBDELIXInfoPathAppEvents infoPath = new OBDELIXInfoPathAppEvents(components);
			infoPath.WindowActivate += delegate(object sender, object document, object window) { InfoPathWindow = window; };
			OBDELIXAccessAppEvents access = new OBDELIXAccessAppEvents(components);
			access.OpenDatabase += delegate { AccessEvents.Add("open"); };
			access.CurrentObjectChanged += delegate(object sender, string name, OBDELIXAcObjectType type, OBDELIXAcObjectState state)
			{
				// Records name, type and state as integers separated by spaces. For example,
				// "Orders" with type 2 and state 1 gives "Orders 2 1", and an empty name with -1
				// and 0 gives " -1 0" with a leading space.
				AccessEvents.Add(name + " " + (int)type + " " + (int)state);
			};
			access.CloseDatabase += delegate { AccessEvents.Add("close"); };
			AddinName = "ObroVik Document Test";
			SupportedApps = OBDELIXOfficeHostApp.ohaWord | OBDELIXOfficeHostApp.ohaExcel | OBDELIXOfficeHostApp.ohaInfoPath | OBDELIXOfficeHostApp.ohaAccess;
		}

		public override IContainer GetContainer()
		{
			return components;
		}

		[ComRegisterFunction]
		public static void AddinRegister(Type t)
		{
			OBDELIXRegister(t);
		}

		[ComUnregisterFunction]
		public static void AddinUnregister(Type t)
		{
			OBDELIXUnregister(t);
		}
	}

	/// <summary>
	/// An Excel automation add-in with one worksheet function.
	/// </summary>
	[ComVisible(true), ProgId("ObroVikMSOTests.ExcelFunctions"), Guid("D1B84F36-07AE-4C29-9E5B-2F6A3C8D1E74")]
	public class ExcelFunctions : OBDELIXExcelAddinModule
	{
		/// <summary>
		/// Static and ordered, so the test can compare the whole lifecycle sequence. The test
		/// clears it before starting Excel.
		/// </summary>
		public static ArrayList Life = new ArrayList();

		public ExcelFunctions()
		{
			AddinInitialize += delegate { Life.Add("initialize"); };
			AddinStartupComplete += delegate { Life.Add("startup complete"); };
			AddinBeginShutdown += delegate { Life.Add("begin shutdown"); };
			AddinFinalize += delegate { Life.Add("finalize"); };
		}

		/// <summary>
		/// Computes sqrt(a*a + b*b) in double arithmetic; for example, (3, 4) gives sqrt(9 + 16) =
		/// 5, which the calc test expects.
		/// </summary>
		public double Hypotenuse(double a, double b)
		{
			return Math.Sqrt(a * a + b * b);
		}

		[ComRegisterFunction]
		public static void AddinRegister(Type t)
		{
			// Uses the Excel automation registration rather than the general add-in registration.
			OBDELIXExcelAddinRegister(t);
		}

		[ComUnregisterFunction]
		public static void AddinUnregister(Type t)
		{
			OBDELIXExcelAddinUnregister(t);
		}
	}

	/// <summary>
	/// Office 2007's offers through the stand-in host: the ribbon, task panes, another host's
	/// application events and Excel's automation add-ins.
	/// </summary>
	public class Office12Tests : IDisposable
	{
		/// <summary>
		/// Path of this test assembly, which the host registers on start and unregisters on
		/// dispose.
		/// </summary>
		private readonly string assembly = typeof(PowerPointAddin).Assembly.Location;
		/// <summary>
		/// Collects everything the host prints, so tests can check host output with Contains.
		/// </summary>
		private readonly StringWriter output = new StringWriter();
		private OfficeHost.Host host;

		public Office12Tests()
		{
			// The host's output writer is static, so every test instance points it at its own
			// fresh writer.
			OfficeHost.Host.Out = output;
		}

		/// <summary>
		/// The order of steps matters: the host is created, installed, the assembly registered,
		/// then started. The version defaults to 12.0, and the Outlook Bar and options tests pass
		/// 11.0.
		/// </summary>
		private void Start(string name, string version = "12.0")
		{
			host = new OfficeHost.Host(name, version);
			host.Install();
			host.Register(assembly);
			host.Start();
		}

		/// <summary>
		/// Does nothing when Start never ran. A test may also call it between Starts to switch
		/// applications; the field is left set, so the final automatic call quits the last host.
		/// </summary>
		public void Dispose()
		{
			if (host != null)
			{
				host.Quit();
				host.Unregister(assembly);
			}
		}

		[Fact]
		public void RibbonIsLoadedAndItsButtonReachesOnClick()
		{
			Start("Microsoft PowerPoint");
			// Assert.Single both checks that exactly one ribbon exists and returns it.
			OfficeHost.Ribbon ribbon = (OfficeHost.Ribbon)Assert.Single(host.Ribbons);
			Assert.Same(ribbon, PowerPointAddin.Last.Loaded);
			Assert.NotNull(ribbon.Root.SelectSingleNode("//*[@id='helloButton']"));

			host.Execute("ribbonclick Hello");
			Assert.Equal(1, PowerPointAddin.Last.Clicks);
			host.Execute("ribbonclick Show");
			Assert.True(PowerPointAddin.Last.Checked);
			// A repurposed built-in command's handler cancels Office's own action.
			host.Execute("ribbonclick FileSave");
			Assert.Contains("built-in action cancelled: FileSave", output.ToString());

			// A changed caption reaches the host once the control is invalidated.
			PowerPointAddin.Last.Button.Caption = "Hi";
			// Setting the caption counts as one invalidation on the host's ribbon; the new caption
			// appears once the ribbon is listed again.
			Assert.Equal(1, ribbon.Invalidations);
			host.Execute("ribbon");
			Assert.Contains("button helloButton \"Hi\"", output.ToString());
		}

		[Fact]
		public void TaskPaneIsMadeByTheHostForEachWindowAndGoesWithIt()
		{
			PaneControl.Disposed = 0;
			Start("Outlook");
			// Outlook 12 starts with one explorer, so there is exactly one pane, hosted in that
			// explorer.
			OfficeHost.TaskPane explorerPane = (OfficeHost.TaskPane)Assert.Single(host.TaskPanes);
			Assert.IsType<PaneControl>(explorerPane.ContentControl);
			Assert.Same(host.Application.ActiveExplorer(), explorerPane.Window);
			Assert.True(explorerPane.Visible);

			// Opens an inspector, which gets its own pane and becomes the window with the visible
			// pane, while the explorer's pane is reported hidden.
			host.Execute("new");
			Assert.Equal(2, host.TaskPanes.Count);
			OfficeHost.TaskPane inspectorPane = (OfficeHost.TaskPane)host.TaskPanes[1];
			Assert.Same(host.Application.ActiveInspector(), inspectorPane.Window);
			Assert.True(inspectorPane.Visible);
			Assert.False(explorerPane.Visible);
			// A dock position set at run time moves the pane in every window.
			OutlookPaneAddin.Last.TaskPanes[0].DockPosition = ADXCTPDockPosition.ctpDockPositionLeft;
			Assert.Equal(ADXCTPDockPosition.ctpDockPositionLeft, explorerPane.DockPosition);
			Assert.Equal(ADXCTPDockPosition.ctpDockPositionLeft, inspectorPane.DockPosition);

			// Closing the inspector removes its pane and disposes that pane's PaneControl once.
			host.Execute("close");
			Assert.Single(host.TaskPanes);
			Assert.Equal(1, PaneControl.Disposed);
		}

		[Fact]
		public void OutlookBarGetsTheShortcutsWhichGoWhenTheUserUnloadsTheAddin()
		{
			Start("Outlook", "11.0");
			Microsoft.Office.Interop.Outlook.OutlookBarGroups groups = host.Application.ActiveExplorer().Panes.Item("OutlookBar").Contents.Groups;
			Microsoft.Office.Interop.Outlook.OutlookBarShortcut shortcut = groups.Item("ObroVik").Shortcuts.Item("Mail");
			Assert.Same(host.Application.Session.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderInbox), shortcut.Target);

			// OnDisconnection takes the custom array by reference, so a variable is needed.
			Array custom = new object[0];
			((Extensibility.IDTExtensibility2)OutlookPaneAddin.Last).OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_UserClosed, ref custom);
			Assert.Throws<ArgumentException>(() => groups.Item("ObroVik"));
			Assert.Equal(1, groups.Count);
		}

		[Fact]
		public void FormRegionIsShownInTheInspectorsOfItsMessageClass()
		{
			// The registry value name becomes the region's internal name, and its data, "="
			// followed by the ProgId, names the add-in that serves it.
			const string regions = @"Software\Microsoft\Office\Outlook\FormRegions\IPM.Note";
			using (RegistryKey k = Registry.CurrentUser.CreateSubKey(regions))
				k.SetValue("ObroVikRegion", "=ObroVikMSOTests.OutlookPaneAddin");
			try
			{
				Start("Outlook");
				host.Execute("new");
				OfficeHost.FormRegion region = Assert.IsType<OfficeHost.FormRegion>(OutlookPaneAddin.Last.Region);
				Assert.Same(host.Application.ActiveInspector(), region.Inspector);
				Assert.Equal("ObroVikRegion", region.InternalName);
			}
			finally
			{
				// Passing false means a missing key raises no error, so cleanup also works if the
				// key was already gone.
				Registry.CurrentUser.DeleteSubKey(regions, false);
			}
		}

		[Fact]
		public void OptionsAndFolderPropertiesGetTheAddinsPages()
		{
			OptionsPage.Applied = 0;
			Start("Outlook", "11.0");
			// Opening Options shows exactly one page, the add-in's OptionsPage.
			host.Execute("options");
			OptionsPage page = Assert.IsType<OptionsPage>(Assert.Single(host.OpenPages));
			page.Changed = true;
			// With Changed set, OK leads to exactly one Apply.
			host.Execute("ok");
			Assert.Equal(1, OptionsPage.Applied);

			// A folder page only for its folder.
			host.Execute("properties Inbox");
			Assert.Single(host.OpenPages);
			host.Execute("cancel");
			// The folder name is quoted because it contains a space; that folder gets no page.
			host.Execute("properties \"Sent Items\"");
			Assert.Empty(host.OpenPages);
			host.Execute("cancel");
			// Cancel never applies, so the count stays at the one from OK.
			Assert.Equal(1, OptionsPage.Applied);
		}

		[Fact]
		public void PowerPointEventReachesTheEventsComponent()
		{
			Start("Microsoft PowerPoint");
			// With an argument, the event passes that text through as the presentation.
			host.Execute("event NewPresentation Presentation2");
			Assert.Equal("Presentation2", PowerPointAddin.Last.NewPresentation);
			// without arguments the event takes the host's own presentation
			host.Execute("event NewPresentation");
			Assert.Same(((OfficeHost.OfficeApplication)host.HostApplication).Document, PowerPointAddin.Last.NewPresentation);
		}

		[Fact]
		public void DynamicMenuGetsItsContentOnEachDropAndItsItemIsClicked()
		{
			Start("Microsoft Word");
			// Each ribbonclick on the menu is one drop, so Drops reaches 2 and the item is
			// captioned "Recent 2".
			host.Execute("ribbonclick Recent");
			host.Execute("ribbonclick Recent");
			host.Execute("ribbonclick \"Recent 2\"");
			Assert.Equal(2, DocumentAddin.Last.Drops);
			Assert.Equal(1, DocumentAddin.Last.ItemClicks);
		}

		[Fact]
		public void WordActivatesItsFirstWindowWhereAPaneThatStartsShownIsShown()
		{
			Start("Microsoft Word");
			OfficeHost.TaskPane pane = (OfficeHost.TaskPane)Assert.Single(host.TaskPanes);
			Assert.Same(((OfficeHost.OfficeApplication)host.HostApplication).ActiveWindow, pane.Window);
			Assert.True(pane.Visible);
			// Excel and PowerPoint make their panes at start with no window
			foreach (string name in new string[] { "Microsoft Excel", "Microsoft PowerPoint" })
			{
				Dispose();
				Start(name);
				Assert.True(((OfficeHost.TaskPane)Assert.Single(host.TaskPanes)).Visible);
			}
		}

		[Fact]
		public void InfoPathEventReachesTheEventsComponent()
		{
			Start("Microsoft InfoPath");
			host.Execute("event WindowActivate");
			Assert.Same(((OfficeHost.OfficeApplication)host.HostApplication).ActiveWindow, DocumentAddin.Last.InfoPathWindow);
		}

		[Fact]
		public void AccessDatabaseAndObjectsReachTheEventsComponentOnItsTimer()
		{
			Start("Microsoft Access");
			// The empty entry sends nothing but still waits, giving the timer a tick between
			// opening the database and opening the form.
			foreach (string command in new string[] { "opendb Sales.accdb", "", "openobject form Orders", "closedb" })
			{
				if (command != "") host.Execute(command);
				// the module's timer looks at Access twice a second
				for (DateTime end = DateTime.Now.AddMilliseconds(1000); DateTime.Now < end; System.Threading.Thread.Sleep(20))
					Application.DoEvents();
			}
			// The order holds only if each step's wait lets the timer catch that step's change.
			Assert.Equal(new object[] { "open", " -1 0", "Orders 2 1", "close" }, DocumentAddin.Last.AccessEvents.ToArray());
		}

		[Fact]
		public void ExcelAutomationAddinLivesWithExcelAndCalculates()
		{
			ExcelFunctions.Life.Clear();
			Start("Microsoft Excel");
			// Starting Excel raises only the first two lifecycle events.
			Assert.Equal(new object[] { "initialize", "startup complete" }, ExcelFunctions.Life.ToArray());
			host.Execute("calc =Hypotenuse(3, 4)");
			Assert.Contains("= 5", output.ToString());
			// Quitting adds begin shutdown and then finalize, in that order.
			host.Quit();
			Assert.Equal(new object[] { "initialize", "startup complete", "begin shutdown", "finalize" }, ExcelFunctions.Life.ToArray());
		}
	}
}
