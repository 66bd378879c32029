/*
 * Checks how the framework picks and writes ribbon markup and decides whether an Outlook bar
 * shows. Each test builds tabs, groups and controls in the Components container of a RulesAddin,
 * which GetContainer returns, so the module finds them when it builds markup. Connect runs
 * OnConnection on that module after its components exist, and markup is then asked for through
 * IRibbonExtensibility, as a host would ask for it, and parsed as XML. The Outlook test calls the
 * two visibility checks directly without connecting.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Xml;
using Extensibility;
using ObroVik.MSO;
using Xunit;

namespace ObroVik.MSO.Tests
{
	/// <summary>
	/// The rules the ribbon markup and the Outlook bars rest on: which ribbon IDs a component is
	/// built for, the markup each ribbon control writes, and when an explorer or inspector bar shows.
	/// </summary>
	public class Office12RulesTests
	{
		/// <summary>
		/// The markup's xmlns:default carries this ProgId, and qualified ids use that prefix.
		/// </summary>
		[System.Runtime.InteropServices.ProgId("ObroVikMSOTests.RulesAddin")]
		private class RulesAddin : OBDELIXAddinModule
		{
			public Container Components = new Container();

			public override IContainer GetContainer()
			{
				return Components;
			}

			public string Markup(string ribbonID)
			{
				// The cast goes through IRibbonExtensibility, the interface a host calls, and not
				// through any method of the module's own.
				return ((IRibbonExtensibility)this).GetCustomUI(ribbonID);
			}
		}

		/// <summary>
		/// The module connected to a Word 2007 of the stand-in host (not started).
		/// </summary>
		private static RulesAddin Connect(RulesAddin addin)
		{
			OfficeHost.Host.Out = new System.IO.StringWriter();
			// The host reports itself as Microsoft Word, version "12.0".
			OfficeHost.Host host = new OfficeHost.Host("Microsoft Word", "12.0");
			// OnConnection takes the custom array by ref, so a variable holding an empty array is
			// passed.
			Array custom = new object[0];
			((IDTExtensibility2)addin).OnConnection(host.HostApplication, ext_ConnectMode.ext_cm_Startup, null, ref custom);
			return addin;
		}

		private static OBDELIXRibbonTab Tab(RulesAddin addin, string id, OBDELIXRibbons ribbons)
		{
			// Made in the module's container, so the module's markup includes the tab without
			// further registration.
			OBDELIXRibbonTab tab = new OBDELIXRibbonTab(addin.Components);
			tab.Id = id;
			tab.Caption = id;
			// The group's id is the tab's id plus "Group", so each tab written carries one group
			// of its own.
			OBDELIXRibbonGroup group = new OBDELIXRibbonGroup(addin.Components);
			group.Id = id + "Group";
			tab.Controls.Add(group);
			// Ribbons decides which ribbon IDs the tab is written for.
			tab.Ribbons = ribbons;
			return tab;
		}

		private static XmlDocument Parse(string xml)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(xml);
			return doc;
		}

		private static string TabIds(RulesAddin addin, string ribbonID)
		{
			ArrayList ids = new ArrayList();
			XmlDocument doc = Parse(addin.Markup(ribbonID));
			foreach (XmlElement e in doc.GetElementsByTagName("tab"))
				ids.Add(e.GetAttribute("id"));
			// Tab ids are joined with commas in document order, so the asserts below also check
			// the order of the tabs.
			return String.Join(",", (string[])ids.ToArray(typeof(string)));
		}

		[Fact]
		public void RibbonIdSelectsTheComponentsBuiltForIt()
		{
			RulesAddin addin = new RulesAddin();
			Tab(addin, "read", OBDELIXRibbons.msrOutlookMailRead);
			Tab(addin, "both", OBDELIXRibbons.msrOutlookMailRead | OBDELIXRibbons.msrOutlookMailCompose);
			Tab(addin, "meeting", OBDELIXRibbons.msrOutlookMeetingRequestRead);
			Tab(addin, "word", OBDELIXRibbons.msrWordDocument);
			Connect(addin);

			// "both" carries the Read and Compose flags together, so it shows under either ID,
			// next to "read" under Read.
			Assert.Equal("read,both", TabIds(addin, "Microsoft.Outlook.Mail.Read"));
			Assert.Equal("both", TabIds(addin, "Microsoft.Outlook.Mail.Compose"));
			Assert.Equal("meeting", TabIds(addin, "Microsoft.Outlook.MeetingRequest.Read"));
			Assert.Equal("word", TabIds(addin, "Microsoft.Word.Document"));
			// "All" at the start takes every component; an ID the module does not know, none.
			Assert.Equal("read,both,meeting,word", TabIds(addin, "All"));
			// For an ID the module does not know, the customUI root is written with no child at
			// all.
			Assert.Null(Parse(addin.Markup("Microsoft.Visio.Drawing")).DocumentElement.FirstChild);
		}

		[Fact]
		public void EachControlWritesItsElementAndOnlyCallbacksTheModuleHas()
		{
			RulesAddin addin = new RulesAddin();
			// With a namespace set, the root declares it as xmlns:shared and ids are written
			// qualified as idQ.
			addin.Namespace = "ObroVik.Rules";
			OBDELIXRibbonTab tab = Tab(addin, "tools", OBDELIXRibbons.msrNone);
			OBDELIXRibbonGroup group = (OBDELIXRibbonGroup)tab.Controls[0];
			OBDELIXRibbonButton toggle = new OBDELIXRibbonButton(addin.Components);
			toggle.Id = "toggle";
			toggle.ToggleButton = true;
			OBDELIXRibbonCheckBox check = new OBDELIXRibbonCheckBox(addin.Components);
			check.Id = "check";
			OBDELIXRibbonEditBox edit = new OBDELIXRibbonEditBox(addin.Components);
			edit.Id = "edit";
			OBDELIXRibbonDropDown drop = new OBDELIXRibbonDropDown(addin.Components);
			drop.Id = "drop";
			OBDELIXRibbonMenu menu = new OBDELIXRibbonMenu(addin.Components);
			menu.Id = "menu";
			OBDELIXRibbonButton inMenu = new OBDELIXRibbonButton(addin.Components);
			inMenu.Id = "inMenu";
			menu.Controls.Add(inMenu);
			OBDELIXRibbonDialogBoxLauncher first = new OBDELIXRibbonDialogBoxLauncher(addin.Components);
			first.Id = "launcher1";
			OBDELIXRibbonDialogBoxLauncher second = new OBDELIXRibbonDialogBoxLauncher(addin.Components);
			second.Id = "launcher2";
			foreach (OBDELIXRibbonCustomControl c in new OBDELIXRibbonCustomControl[] { toggle, check, edit, drop, menu, first, second })
				group.Controls.Add(c);
			// Ribbons is set only after every control has been added to the group.
			tab.Ribbons = OBDELIXRibbons.msrWordDocument;
			Connect(addin);

			// The markup ends where its XML does, with no unused stream buffer after it.
			string markup = addin.Markup("Microsoft.Word.Document");
			// A NUL character would mean the stream's unused buffer space was copied into the
			// string.
			Assert.DoesNotContain("\0", markup);
			XmlDocument doc = Parse(markup);
			XmlElement root = doc.DocumentElement;
			Assert.Equal("ribbonLoaded_Callback", root.GetAttribute("onLoad"));
			Assert.Equal("ObroVik.Rules", root.GetAttribute("xmlns:shared"));
			Assert.Equal("ObroVikMSOTests.RulesAddin", root.GetAttribute("xmlns:default"));
			// Each attribute value ending in "_Callback" must name a public method on the module,
			// since GetMethod with only a name finds public members.
			foreach (XmlElement e in doc.SelectNodes("//*"))
				foreach (XmlAttribute a in e.Attributes)
					if (a.Value.EndsWith("_Callback"))
						Assert.True(addin.GetType().GetMethod(a.Value) != null, e.LocalName + " names " + a.Value);

			XmlNamespaceManager ns = new XmlNamespaceManager(doc.NameTable);
			ns.AddNamespace("c", "http://schemas.microsoft.com/office/2006/01/customui");
			// With a namespace the ids are qualified by the add-in's ProgID.
			XmlElement button = (XmlElement)doc.SelectSingleNode("//c:toggleButton[@idQ='default:toggle']", ns);
			Assert.NotNull(button);
			// A toggle button writes a toggleButton element whose onAction reports its state, with
			// getPressed and getSize alongside.
			Assert.Equal("onActionState_Callback", button.GetAttribute("onAction"));
			Assert.Equal("getPressed_Callback", button.GetAttribute("getPressed"));
			Assert.Equal("getSize_Callback", button.GetAttribute("getSize"));
			XmlElement checkBox = (XmlElement)doc.SelectSingleNode("//c:checkBox", ns);
			Assert.Equal("onActionState_Callback", checkBox.GetAttribute("onAction"));
			Assert.Equal("OnChange_Callback", ((XmlElement)doc.SelectSingleNode("//c:editBox", ns)).GetAttribute("onChange"));
			XmlElement dropDown = (XmlElement)doc.SelectSingleNode("//c:dropDown", ns);
			Assert.Equal("onActionSelected_Callback", dropDown.GetAttribute("onAction"));
			Assert.Equal("getItemCount_Callback", dropDown.GetAttribute("getItemCount"));
			// A button in a menu takes the menu's size; a group has one dialog box launcher.
			XmlElement menuButton = (XmlElement)doc.SelectSingleNode("//c:menu/c:button", ns);
			Assert.NotNull(menuButton);
			// The button inside the menu writes no getSize of its own.
			Assert.False(menuButton.HasAttribute("getSize"));
			// Two launchers were added to the group, but only one dialogBoxLauncher is written.
			Assert.Equal(1, doc.SelectNodes("//c:dialogBoxLauncher", ns).Count);
		}

		[Fact]
		public void OutlookBarsShowForTheirItemTypesAndFolders()
		{
			RulesAddin addin = new RulesAddin();
			OBDELIXFolderNamesCollection folders = new OBDELIXFolderNamesCollection(null);
			folders.Add("Personal Folders\\Orders");
			const int mailFolder = 0, contactFolder = 2, mailItem = 43, contactItem = 40;

			// An explorer bar: the folder's default item type first, then "" or "*", its folder, or one of its folders.
			Assert.True(addin.CheckExplorerCommandBarVisible("*", "Personal Folders\\Inbox", folders, OBDELIXOlExplorerItemTypes.olMailItem, mailFolder));
			// The contact folder's default type is not in olMailItem, so the bar stays hidden even
			// with "*".
			Assert.False(addin.CheckExplorerCommandBarVisible("*", "Personal Folders\\Contacts", folders, OBDELIXOlExplorerItemTypes.olMailItem, contactFolder));
			// An empty folder name also matches any folder, and olContactItem in the bar's types
			// matches the contact folder.
			Assert.True(addin.CheckExplorerCommandBarVisible("", "Personal Folders\\Contacts", folders, OBDELIXOlExplorerItemTypes.olMailItem | OBDELIXOlExplorerItemTypes.olContactItem, contactFolder));
			// The folder name is compared without regard to case.
			Assert.True(addin.CheckExplorerCommandBarVisible("personal folders\\inbox", "Personal Folders\\Inbox", folders, OBDELIXOlExplorerItemTypes.olMailItem, mailFolder));
			// Orders is not the bar's folder but is in its folders collection, so the bar shows;
			// Sent Items is in neither, so it does not.
			Assert.True(addin.CheckExplorerCommandBarVisible("Personal Folders\\Inbox", "Personal Folders\\Orders", folders, OBDELIXOlExplorerItemTypes.olMailItem, mailFolder));
			Assert.False(addin.CheckExplorerCommandBarVisible("Personal Folders\\Inbox", "Personal Folders\\Sent Items", folders, OBDELIXOlExplorerItemTypes.olMailItem, mailFolder));

			// An inspector bar: its item's class and the item's folder.
			Assert.True(addin.CheckInspectorCommandBarVisible("*", "Personal Folders\\Inbox", folders, OBDELIXOlInspectorItemTypes.olMail, mailItem));
			// An inspector bar checks the item's class against its types: contactItem is not in
			// olMail, so the bar stays hidden.
			Assert.False(addin.CheckInspectorCommandBarVisible("*", "Personal Folders\\Contacts", folders, OBDELIXOlInspectorItemTypes.olMail, contactItem));
			// The folder rule matches the explorer's: Orders is in the folders collection, Drafts
			// is not.
			Assert.True(addin.CheckInspectorCommandBarVisible("Personal Folders\\Inbox", "Personal Folders\\Orders", folders, OBDELIXOlInspectorItemTypes.olMail, mailItem));
			Assert.False(addin.CheckInspectorCommandBarVisible("Personal Folders\\Inbox", "Personal Folders\\Drafts", folders, OBDELIXOlInspectorItemTypes.olMail, mailItem));
		}
	}
}
