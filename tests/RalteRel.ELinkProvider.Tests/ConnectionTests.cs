/*
 * Tests ELinkConnection's session handling against a server reached through the Server helper. A
 * login yields a session ID that a connection string can carry, and the connection's user is read
 * from that session. A closed connection logs the session out, so reopening it leaves the user
 * unreadable. The tests also cover the licence check, how server faults surface, and the rules of
 * ConnectionStringProperties.
 */
using System;
using System.ComponentModel;
using System.Data;
using Xunit;
using RalteRel.ELinkProvider;
using RalteRel.ELinkProvider.Internal;

namespace RalteRel.ELinkProvider.Tests
{
	public class ConnectionTests
	{
		[Fact]
		public void LoginOpensASessionAndCloseLogsItOut() {
			// Logs in separately and returns the session ID the connection string then names.
			string sessionId = Server.LogIn( Server.Login );
			ELinkConnection connection = Server.Connection( Server.Login + ";SessionID=" + sessionId );
			connection.Open();
			Assert.Equal( "elink", connection.User );
			connection.Close();
			Assert.Equal( ConnectionState.Closed, connection.State );
			// Closing a connection that never opened, as a finally block may, does nothing.
			Server.Connection( "User=elink" ).Close();

			// The session named in the connection string was logged out by Close, so reading User
			// fails with NOT_LOGGED_IN.
			connection.Open();
			ELinkException e = Assert.Throws<ELinkException>( () => connection.User );
			Assert.Equal( "NOT_LOGGED_IN", e.Message );
		}

		[Fact]
		public void OpenWithASessionIdReusesTheSession() {
			string sessionId = Server.LogIn( Server.Login );
			ELinkConnection connection = Server.Connection( "Server=" + Server.Address + ";SessionID=" + sessionId );
			connection.Open();
			Assert.Equal( sessionId, connection.SessionID );
			Assert.Equal( "elink", connection.User );
			// Opening a connection that is already open throws.
			Assert.Throws<InvalidOperationException>( () => connection.Open() );
		}

		[Fact]
		public void AliasListAndCurrentUser() {
			Assert.Equal( new[] { "Sales", "Sales Archive", "Support" }, Server.Connection( "Server=" + Server.Address ).GetAliasList() );
			Assert.Equal( "elink", Server.Open().User );
			// Reading User needs an open connection.
			Assert.Throws<InvalidOperationException>( () => Server.Connection( Server.Login ).User );
		}

		[Fact]
		public void NoLicenceNoConnection() {
			Assert.Throws<LicenseException>( () => new ELinkConnection( Server.Login ) );
			// Behind the constructor's check, Login checks the key again before any request.
			Assert.Throws<LicenseException>( () => Server.Connection( Server.Login ).Open() );
		}

		[Fact]
		public void AFaultBecomesAnELinkException() {
			ELinkConnection connection = Server.Open();
			Assert.Equal( "UNKNOWN_COMMAND", Assert.Throws<ELinkException>( () => connection.ExecuteSoapCommand( "<elink:nothing />" ) ).Message );
		}

		[Fact]
		public void ConnectionStringRules() {
			// The parse trims the trailing slash from the server, keeps everything after the first
			// "=" as the password ("a=b"), defaults User to "", leaves SessionID null, and reads
			// the timeout as unsigned.
			ConnectionStringProperties properties = new ConnectionStringProperties( "server=" + Server.Address + "/;Password=a=b;Connection Timeout=30" );
			Assert.Equal( Server.Address, properties.Server.ToString() );
			Assert.Equal( "a=b", properties.Password );
			Assert.Equal( "", properties.User );
			Assert.Null( properties.SessionID );
			Assert.Equal( 30u, properties.ConnectionTimeout );
			// Keys match without regard to case, so repeating a key in another case is rejected.
			Assert.Throws<ArgumentException>( () => new ConnectionStringProperties( "User=a;user=b" ) );
			Assert.Throws<ArgumentException>( () => new ConnectionStringProperties( "Connection Timeout=-5" ) );
			Assert.Throws<ArgumentException>( () => new ConnectionStringProperties( "Server=not a uri" ) );
			// A well-formed URI whose path ends in elink.exe is refused.
			Assert.Throws<ArgumentException>( () => new ConnectionStringProperties( "Server=http://127.0.0.1:8085/elink.exe" ) );
		}
	}
}
