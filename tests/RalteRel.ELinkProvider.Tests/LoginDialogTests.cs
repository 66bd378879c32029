/*
 * Tests LoginDialog as it builds its lists from the user's cookie files and the server's aliases.
 * The constructor writes two cookie files into a temp folder and points the registry's Cookies
 * shell folder there. Each test then opens a dialog on an unopened connection and reads its inner
 * controls through Server.Get. The dialog fills its fields from the connection string, keeps a
 * server summary in step with its properties, filters aliases by a root directory, and checks the
 * licence when OK is pressed.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32;
using Xunit;
using RalteRel.ELinkProvider;
using RalteRel.ELinkProvider.Forms;

namespace RalteRel.ELinkProvider.Tests
{
	public class LoginDialogTests
	{
		/// <summary>The dialog lists the servers of the eLink cookies in the user's cookie folder.</summary>
		public LoginDialogTests() {
			// Each cookie file holds a server path on its third line.
			string folder = Path.Combine( Path.GetTempPath(), "elink-cookies" );
			Directory.CreateDirectory( folder );
			File.WriteAllText( Path.Combine( folder, "user@eLink[1].txt" ), "S_ID\nx\n127.0.0.1:8085/elink.dll/\n0\n0\n30000001\n0\n29999999\n*\n" );
			File.WriteAllText( Path.Combine( folder, "user@eLink[2].txt" ), "S_ID\nx\nold.example/elink.dll/\n0\n0\n30000000\n0\n29999999\n*\n" );
			using( RegistryKey key = Registry.CurrentUser.CreateSubKey( @"Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders" ) )
				key.SetValue( "Cookies", folder );
		}

		[Fact]
		public void WithoutAServerTheDialogPreselectsTheLatestKnownServer() {
			using( LoginDialog dialog = new LoginDialog( Server.Connection( "User=elink" ) ) ) {
				// The servers appear as full addresses built from the cookies' paths, in the order
				// asserted here, and the first is preselected.
				Assert.Equal( new object[] { Server.Address, "http://old.example/elink.dll" }, Items( (ComboBox) Server.Get( dialog, "comServerList" ) ) );
				Assert.Equal( Server.Address, dialog.ServerName );
			}
		}

		[Fact]
		public void TheDialogOpensPrefilledAndLoadsTheAliases() {
			ELinkConnection connection = Server.Connection( "Server=" + Server.Address + ";Database=Support;User=elink" );
			using( LoginDialog dialog = new LoginDialog( connection ) ) {
				dialog.Show();
				Assert.Equal( "elink", dialog.Username );
				Assert.Equal( Server.Address, dialog.ServerName );
				Assert.Equal( "Support", dialog.Database );
				Control summary = (Control) Server.Get( dialog, "txtServerProperties" );
				// The summary reads as database, then " @ ", then the server's host name.
				Assert.Equal( "Support @ 127.0.0.1", summary.Text );

				// "..." pops up the server properties; closing them updates the summary.
				Control properties = (Control) Server.Get( dialog, "panServerProperties" );
				summary.Controls.OfType<Button>().Single().PerformClick();
				Assert.True( properties.Visible );
				// Changing the server while the properties pop-up is open shows in the summary
				// only after the pop-up closes.
				dialog.ServerName = "http://localhost:8085/elink.dll";
				((ToolStripDropDown) properties.Parent).Close();
				Assert.Equal( "Support @ localhost", summary.Text );

				// The root directory filters the aliases; "More..." brings back the full list.
				AliasSelector aliases = (AliasSelector) Server.Get( dialog, "comAliasList" );
				ComboBox list = (ComboBox) Server.Get( aliases, "comAliasList" );
				// The lowercase root "sales" still keeps "Sales" and "Sales Archive", and a
				// "More..." entry is appended.
				aliases.RootDirectory = "sales";
				aliases.PopulateAliasList();
				Assert.Equal( new object[] { "Sales", "Sales Archive", "More..." }, Items( list ) );
				// Selecting "More..." replaces the filtered list with the full alias list.
				list.SelectedIndex = 2;
				Assert.Equal( new object[] { "Sales", "Sales Archive", "Support" }, Items( list ) );

				// OK logs in with what the dialog holds, behind the licence check that still refuses.
				dialog.Password = "elink";
				Assert.Throws<LicenseException>( () => ((Button) Server.Get( dialog, "cmdOK" )).PerformClick() );
			}
		}

		/// <summary>
		/// Copies the combo box items into an array so they can be compared in order.
		/// </summary>
		private static object[] Items( ComboBox list ) {
			object[] items = new object[list.Items.Count];
			list.Items.CopyTo( items, 0 );
			return items;
		}
	}
}
