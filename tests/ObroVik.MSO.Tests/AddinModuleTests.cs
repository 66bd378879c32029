/*
 * TestAddin is an add-in module built the way the project's add-ins are: a temporary Outlook bar
 * with one button, an inspector bar, and handlers for errors and shutdown. AddinModuleTests gives
 * each test a fresh data directory, installs the OfficeHost host and registers the assembly, which
 * runs AddinRegister. Tests then start the host and check bars, clicks, errors and disconnection
 * through the Office CommandBars API. The host creates the add-in instance itself, so TestAddin
 * reports through static fields that each test's constructor resets.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Runtime.InteropServices;
using Extensibility;
using Microsoft.Office.Core;
using Microsoft.Win32;
using ObroVik.MSO;
using Xunit;

namespace ObroVik.MSO.Tests
{
	/// <summary>
	/// An add-in as the add-ins of the project are written: a module with a temporary bar and a
	/// button, registered through its [ComRegisterFunction].
	/// </summary>
	[ComVisible(true), ProgId("ObroVikMSOTests.TestAddin"), Guid("5B0C2F7E-6A43-4D8E-9C31-2E7F4A1B9D60")]
	public class TestAddin : OBDELIXAddinModule
	{
		/// <summary>
		/// The last instance constructed, which lets tests reach the one the host created.
		/// </summary>
		public static TestAddin Last;
		public static int Clicks;
		public static bool ThrowOnClick;
		public static Exception Error;
		public static int Shutdowns;

		/// <summary>
		/// Owns the bars and buttons; GetContainer hands it to the module.
		/// </summary>
		private Container components = new Container();
		public OBDELIXCommandBar Bar;
		public OBDELIXCommandBarButton Button;
		public OBDELIXOlInspectorCommandBar MailBar;

		public TestAddin()
		{
			Last = this;
			Bar = new OBDELIXCommandBar(components);
			Bar.CommandBarName = "ObroVik Test";
			Bar.SupportedApps = OBDELIXOfficeHostApp.ohaOutlook;
			Bar.Temporary = true;
			Button = new OBDELIXCommandBarButton(components);
			Button.Caption = "Say Hello";
			Button.ControlTag = "OBROVIK_TEST_HELLO";
			Button.Temporary = true;
			Bar.Controls.Add(Button);
			MailBar = new OBDELIXOlInspectorCommandBar(components);
			MailBar.CommandBarName = "ObroVik Mail";
			MailBar.Temporary = true;
			OBDELIXCommandBarButton mailButton = new OBDELIXCommandBarButton(components);
			mailButton.Caption = "Check Mail";
			mailButton.Temporary = true;
			MailBar.Controls.Add(mailButton);
			// When ThrowOnClick is set the handler throws, so the test can see the failure arrive
			// at OnError.
			Button.Click += delegate(object sender)
			{
				if (ThrowOnClick) throw new InvalidOperationException("hello failed");
				Clicks++;
			};
			AddinName = "ObroVik Test";
			SupportedApps = OBDELIXOfficeHostApp.ohaOutlook;
			// Marks the error handled after recording it; the test expects it wrapped in
			// OBDELIXExternalException.
			OnError += delegate(OBDELIXErrorEventArgs e) { Error = e.OBDELIXError; e.Handled = true; };
			// Counted so the test can check that a quit raises it once.
			AddinBeginShutdown += delegate { Shutdowns++; };
		}

		public override IContainer GetContainer()
		{
			return components;
		}

		/// <summary>
		/// COM registration calls this, which writes the registry keys checked in
		/// RegisterWritesTheKeysOfficeLoadsByAndUnregisterRemovesThem.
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
	/// The module's life as the Office stand-in host drives it.
	/// </summary>
	public class AddinModuleTests : IDisposable
	{
		private const string AddinKey = @"Software\Microsoft\Office\Outlook\AddIns\ObroVikMSOTests.TestAddin";
		private readonly string assembly = typeof(TestAddin).Assembly.Location;
		private readonly OfficeHost.Host host;

		public AddinModuleTests()
		{
			// A new directory for each test, handed to the host through OFFICEHOST_DATA.
			string data = Path.Combine(Path.GetTempPath(), "obrovik-msotests-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(data);
			Environment.SetEnvironmentVariable("OFFICEHOST_DATA", data);
			// Host output goes into a StringWriter instead of the console.
			OfficeHost.Host.Out = new StringWriter();
			// Static counters survive between tests, so each test starts them from zero.
			TestAddin.Clicks = 0;
			TestAddin.ThrowOnClick = false;
			TestAddin.Error = null;
			TestAddin.Shutdowns = 0;
			host = new OfficeHost.Host("Outlook", "11.0");
			host.Install();
			host.Register(assembly);
		}

		public void Dispose()
		{
			host.Unregister(assembly);
		}

		private CommandBar FindBar(string name)
		{
			// Searches the bars of the active explorer; inspector bars live elsewhere.
			return FindBar(host.Application.ActiveExplorer().CommandBars, name);
		}

		private static CommandBar FindBar(CommandBars bars, string name)
		{
			foreach (CommandBar bar in bars)
				if (bar.Name == name) return bar;
			return null;
		}

		[Fact]
		public void RegisterWritesTheKeysOfficeLoadsByAndUnregisterRemovesThem()
		{
			using (RegistryKey key = Registry.CurrentUser.OpenSubKey(AddinKey))
			{
				Assert.NotNull(key);
				// The key must hold LoadBehavior 3 and the add-in's friendly name.
				Assert.Equal(3, key.GetValue("LoadBehavior"));
				Assert.Equal("ObroVik Test", key.GetValue("FriendlyName"));
			}
			host.Unregister(assembly);
			Assert.Null(Registry.CurrentUser.OpenSubKey(AddinKey));
		}

		[Fact]
		public void ConnectCreatesTheBarAndItsButtonInTheHost()
		{
			host.Start();
			Assert.Equal(OBDELIXOfficeHostApp.ohaOutlook, TestAddin.Last.HostType);
			CommandBar bar = FindBar("ObroVik Test");
			Assert.NotNull(bar);
			Assert.True(bar.Visible);
			ICommandBarControl control = bar.FindControl(Type.Missing, Type.Missing, "OBROVIK_TEST_HELLO", Type.Missing, false);
			Assert.NotNull(control);
			Assert.Equal("Say Hello", ((CommandBarControl)control).Caption);
			Assert.True(TestAddin.Last.Button.IsConnected);
			// bars added at run time keep their place when an earlier one is removed
			TestAddin module = TestAddin.Last;
			// Bars added at run time must keep their lookup by name after an earlier bar is
			// deleted.
			OBDELIXCommandBar first = module.CommandBarAdd(typeof(OBDELIXCommandBar), "ObroVik First", OBDELIXMsoBarPosition.obdelixMsoBarFloating, true);
			OBDELIXCommandBar second = module.CommandBarAdd(typeof(OBDELIXCommandBar), "ObroVik Second", OBDELIXMsoBarPosition.obdelixMsoBarFloating, true);
			module.DeleteFromContainer(first);
			OBDELIXCommandBar third = module.CommandBarAdd(typeof(OBDELIXCommandBar), "ObroVik Third", OBDELIXMsoBarPosition.obdelixMsoBarFloating, true);
			Assert.Same(second, module.CommandBarByName("ObroVik Second"));
			module.DeleteFromContainer(second);
			Assert.Null(module.CommandBarByName("ObroVik Second"));
			// A bar added after the deletions is the last one in the module's list.
			Assert.Equal(module.CommandBarsCount - 1, module.CommandBarIndexOf(third));
			host.Quit();
		}

		[Fact]
		public void ANewInspectorGetsTheInspectorBar()
		{
			host.Start();
			Assert.Null(FindBar("ObroVik Mail"));
			host.Execute("new");
			// The inspector bar exists only in the inspector opened by "new", not in the explorer.
			CommandBar bar = FindBar(host.Application.ActiveInspector().CommandBars, "ObroVik Mail");
			Assert.NotNull(bar);
			Assert.Equal(1, bar.Controls.Count);
			host.Quit();
		}

		[Fact]
		public void AClickReachesTheHandlerAndItsErrorReachesOnError()
		{
			host.Start();
			host.Execute("click \"Say Hello\"");
			Assert.Equal(1, TestAddin.Clicks);
			TestAddin.ThrowOnClick = true;
			host.Execute("click \"Say Hello\"");
			Assert.IsType<OBDELIXExternalException>(TestAddin.Error);
			Assert.Equal("hello failed", TestAddin.Error.InnerException.Message);
			host.Quit();
		}

		[Fact]
		public void ShutdownRaisesBeginShutdownAndDisconnectRemovesTemporaryBars()
		{
			host.Start();
			// OnDisconnection needs an array by ref; an empty one is passed.
			Array custom = new object[0];
			// The user unloads the add-in while the host runs.
			((IDTExtensibility2)TestAddin.Last).OnDisconnection(ext_DisconnectMode.ext_dm_UserClosed, ref custom);
			Assert.Null(FindBar("ObroVik Test"));
			Assert.False(TestAddin.Last.Button.IsConnected);
			host.Quit();
			// Disconnecting does not count as a shutdown; only the quit raises AddinBeginShutdown,
			// once.
			Assert.Equal(1, TestAddin.Shutdowns);
		}
	}
}
