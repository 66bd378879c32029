using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Net;
using System.Reflection;
using System.Text;
using System.Web;
using System.Xml;
using RalteRel.ELinkProvider.Internal;
using RalteRel.ELinkProvider.Forms;
using RalteRel.Shared;

namespace RalteRel.ELinkProvider
{
	/// <summary>
	/// Description of ELinkConnection
	/// </summary>
	[LicenseProvider(typeof(RalteRelLicenseProvider))]
	public sealed class ELinkConnection : Component, IDbConnection, ILicensableObject
	{
		private string _sessionId;
		private ConnectionStringProperties _connectionStringProperties;
		private ConnectionState _state;
		private bool _showLoginDialog = false;
		private License _license;

		/// <summary>
		/// Create a new instance of ELinkConnection.
		/// </summary>
		public ELinkConnection() : this(null) {}

		/// <summary>
		/// Create a new instance of ELinkConnection with the specified ConnectionString.
		/// </summary>
		/// <param name="connectionString">The connection string to use.</param>
		public ELinkConnection(string connectionString)
		{
			_state = ConnectionState.Closed;

			// Validate throws LicenseException when no valid license is found, so construction
			// itself fails without one. The license is kept for the host, server and alias checks
			// in Login.
			_license = LicenseManager.Validate(GetType(), this);

			if( connectionString != null )
				_connectionStringProperties = new ConnectionStringProperties(connectionString);
			else
				_connectionStringProperties = new ConnectionStringProperties();
		}

		/// <summary>
		/// Get or set the connection string for this connection.
		/// </summary>
		[Category("Connection")]
		public string ConnectionString
		{
			get {return _connectionStringProperties.ConnectionString;}
			set {_connectionStringProperties.ConnectionString = value;}
		}

		/// <summary>
		/// Get or set whether a login dialog is shown when the connection is opened.
		/// </summary>
		[DefaultValue(false)]
		[Category("Connection")]
		public bool ShowLoginDialog
		{
			get {return _showLoginDialog;}
			set {_showLoginDialog = value;}
		}

		/// <summary>
		/// Return the connection timeout for this connection.
		/// </summary>
		[Browsable(false)]
		public int ConnectionTimeout
		{
			get {return (int) _connectionStringProperties.ConnectionTimeout;}
		}

		/// <summary>
		/// Return the name of the database for this connection.
		/// </summary>
		[Browsable(false)]
		public string Database
		{
			get {return _connectionStringProperties.Database;}
		}

		/// <summary>
		/// Return the name of the host server for this connection.
		/// </summary>
		[Browsable(false)]
		public string Server
		{
			get 
			{
				if( _connectionStringProperties.Server == null )
					throw new InvalidOperationException("The server property has not been set.");
				
				return _connectionStringProperties.Server.ToString();
			}
		}

		/// <summary>
		/// If the connection is open, return the username associated
		/// with this connection's session.
		/// </summary>
		[Browsable(false)]
		public string User
		{
			get 
			{
				// Every read of User makes a round trip to the server.
				if( State != ConnectionState.Open )
					throw new InvalidOperationException("The connection is not open.");

				XmlDocument xmlOut = ExecuteSoapCommand(
					"<elink:common><data type=\"currentusername\" /></elink:common>");
				return xmlOut.InnerText;
			}
		}

		/// <summary>
		/// Gets the current state of the connection.
		/// </summary>
		[Browsable(false)]
		public ConnectionState State
		{
			get {return _state;}
		}

		IDbTransaction IDbConnection.BeginTransaction()
		{
			throw new NotSupportedException("Transactions are not supported.");
		}

		IDbTransaction IDbConnection.BeginTransaction(IsolationLevel il)
		{
			throw new NotSupportedException("Transactions are not supported.");
		}

		void IDbConnection.ChangeDatabase(string databaseName)
		{
			throw new NotSupportedException("Change database is not supported.");
		}

		/// <summary>
		/// Close the connection.
		/// </summary>
		public void Close()
		{
			// Logout is sent before the session id is cleared because the request carries the
			// current session cookie. If it throws, the session id and state stay unchanged.
			if( State != ConnectionState.Open )
				return;
			ExecuteSoapCommand("<elink:logout />");
			_sessionId = "";
			_state = ConnectionState.Closed;
		}

		/// <summary>
		/// Return a new command instance associated with this connection.
		/// </summary>
		/// <returns>An instance of ELinkSelectCommand</returns>
		public IDbCommand CreateCommand()
		{
			ELinkSelectCommand command = new ELinkSelectCommand();
			command.Connection = this;
			return command;
		}

		/// <summary>
		/// Open a connection to the host server and authenticate this
		/// connection to the selected database.
		/// </summary>
		public void Open()
		{
			if( State == ConnectionState.Open )
				throw new InvalidOperationException("The connection is already open.");

			// use a session id, if provided
			if( _connectionStringProperties.SessionID == null )
			{
				if( ShowLoginDialog ) // generate a session id using LoginDialog
				{
					// The dialog result is not checked here. State is Open afterwards only if the
					// dialog opened the connection.
					LoginDialog dlg = new LoginDialog(this);
					dlg.ShowDialog();
				}
				else // if a session id has not been provide, login to the eLink server
					Login();
			}
			else // a session id was provide, mark the connection as open
			{
				_sessionId = _connectionStringProperties.SessionID;
				_state = ConnectionState.Open;
			}
		}

		/// <summary>
		/// Authenticate this connection's session using the ConnectionString.
		/// </summary>
		internal void Login()
		{
			if( _connectionStringProperties.Server == null )
				throw new InvalidOperationException("No server is selected.");

			if( _connectionStringProperties.Database == null )
				throw new InvalidOperationException("No database is selected.");

			// verify our component license to make sure we are allowed to login to this server/database
			// a LicenseException will be thrown without valid licenses
			bool hasLicenseForAccess;
			// The host check passes with either a key for all host applications or a key naming
			// some assembly loaded in the current AppDomain.
			if( RalteRelLicenseProvider.HasLicenseKey(this, _license.LicenseKey, LicenseKeyTypes.AllHostApplications, "") )
			{
				// any application can host these components
			}
			else
			{
				hasLicenseForAccess = false;
				// Every loaded assembly is tested. One match is enough, and the loop does not stop
				// at it.
				foreach( Assembly a in AppDomain.CurrentDomain.GetAssemblies() )
				{
					if( RalteRelLicenseProvider.HasLicenseKey(this, _license.LicenseKey, LicenseKeyTypes.HostApplicationType, a.GetName().Name) )
					{
						// only the named assembly may host these components
						hasLicenseForAccess = true;
					}
				}

				if( !hasLicenseForAccess ) // application not licensed to host these components
					throw new LicenseException(GetType(), this, String.Format("You do not have a license to host an ELinkConnection in {0}.", AppDomain.CurrentDomain.FriendlyName));
			}

			// Server and then alias are checked. Each passes with an unlimited key or with a key
			// naming that exact value.
			if( RalteRelLicenseProvider.HasLicenseKey(this, _license.LicenseKey, LicenseKeyTypes.UnlimitedServers, "") )
			{
				// connection can connect to any server
			}
			else if( RalteRelLicenseProvider.HasLicenseKey(this, _license.LicenseKey, LicenseKeyTypes.Server, Server) )
			{
				// user is licensed to connect to this server
			}
			else
				throw new LicenseException(GetType(), this, 
					String.Format("You do not have a license to connect to the server {0}.", Server));

			if( RalteRelLicenseProvider.HasLicenseKey(this, _license.LicenseKey, LicenseKeyTypes.UnlimitedAliases, "") )
			{
				// connection can connect to any database alias
			}
			else if( RalteRelLicenseProvider.HasLicenseKey(this, _license.LicenseKey, LicenseKeyTypes.Alias, Database) )
			{
				// user is licensed to connect to this database alias
			}
			else
				throw new LicenseException(GetType(), this, 
					String.Format("You do not have a license to connect to the database alias {0}.", Database));

			// get a new session id from the server and store it
			string sessionId = GetNewSessionID();

			// send login command to verify the new session id
			AuthenticateSessionID(sessionId);

			// once all of this succeeds, store the session id and mark the connection as open
			_sessionId = sessionId;
			// Reached only after the license checks, the session request and the login all
			// succeed. A failure at any step leaves the connection Closed with no session stored.
			_state = ConnectionState.Open;
		}

		/// <summary>
		/// Request a new session id from the connection's server.
		/// This session id is not authenticated.
		/// </summary>
		/// <returns>A valid session id.</returns>
		private string GetNewSessionID()
		{
			string sessionId = null;

			// get a session id from the server
			WebResponse response = GetSoapResponse("", "");
			// A header such as "S_ID=abc; path=/" splits into "S_ID=abc" and " path=/". Only a
			// part that starts exactly with S_ID= and has a single '=' yields the id.
			if( response.Headers["Set-Cookie"] != null ) 
			{
				string cookie = response.Headers["Set-Cookie"];
				string[] cookieParts = cookie.Split(';');
				foreach( string cookieData in cookieParts )
				{
					if( cookieData.StartsWith("S_ID=") )
					{
						string[] cookieDataParts = cookieData.Split('=');
						if( cookieDataParts.Length == 2 )
							sessionId = cookieDataParts[1];
					}
				}
			}
			// The response is closed before the missing-id check, so it is released even when that
			// check throws.
			response.Close();

			if( sessionId == null )
				throw new ELinkException("The server did not return a session id.");

			return sessionId;
		}

		/// <summary>
		/// Authenticate a session id using the username, password and database
		/// specified by ConnectionString.
		/// </summary>
		/// <param name="sessionId">The session id to validate.</param>
		private void AuthenticateSessionID( string sessionId )
		{
			if( _connectionStringProperties.Database == null )
				throw new InvalidOperationException("\"Database\" connection string parameter is required to open a connection.");

			if( _connectionStringProperties.User == null )
				throw new InvalidOperationException("\"User\" connection string parameter is required to open a connection.");

			// send login request
			ExecuteSoapCommand(
				"<elink:login login=\"" + HttpUtility.HtmlEncode(_connectionStringProperties.User) + 
				"\" password=\"" + HttpUtility.HtmlEncode(_connectionStringProperties.Password) + 
				"\" dbpath=\"" + HttpUtility.HtmlEncode(_connectionStringProperties.Database) + "\" />", 
				sessionId);
		}

		/// <summary>
		/// Return a list of database aliases available on the server connection specified
		/// by ConnectionString.
		/// </summary>
		/// <returns>An array of connection strings.</returns>
		public string[] GetAliasList()
		{
			// Needs no session. Before Open, _sessionId is null and the request goes without a
			// cookie.
			string command = "<elink:common><datacontainer type='aliaslist' /></elink:common>";
			XmlDocument xmlOut = ExecuteSoapCommand(command);

			ArrayList list = new ArrayList();
			XmlNodeList aliases = xmlOut.SelectNodes("//ROW");
			foreach( XmlNode node in aliases ) 
			{
				if( node.InnerText != null )
					list.Add(node.InnerText);
			}

			return (string[]) list.ToArray(typeof(string));
		}

		/// <summary>
		/// Submit a soap command for this connection.
		/// </summary>
		/// <param name="command">The command to submit.</param>
		/// <returns>An XmlDocument that represents the server's response.</returns>
		public XmlDocument ExecuteSoapCommand(string command)
		{
			return ExecuteSoapCommand(command, _sessionId);
		}

		/// <summary>
		/// Submit a soap command to a server using a specified session id.
		/// </summary>
		/// <param name="command">The command to submit.</param>
		/// <param name="sessionId">The session id to use for the command.</param>
		/// <returns>An XmlDocument that represents the server's response.</returns>
		private XmlDocument ExecuteSoapCommand( string command, string sessionId )
		{
			// The Server getter throws InvalidOperationException itself when no server is set.
			if( Server == null )
				throw new InvalidOperationException("The connection does not have a server address.");

			// build the request and read the response
			WebResponse response = GetSoapResponse(command, sessionId);
			StreamReader reader = new StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8);
			string xmlData = reader.ReadToEnd();
			reader.Close();
			response.Close();

			XmlDocument xmlOut = new XmlDocument();
			try {xmlOut.LoadXml(xmlData);} // possible exception: parsing error with malformed xml
			catch(XmlException xx)
			{
				throw new ELinkException("The server returned invalid xml.", xx);
			}

			// look for SOAP fault
			XmlNode fault = xmlOut.SelectSingleNode("//faultstring");
			if( fault != null )
			{
				string faultString = "";
				if( fault.InnerText != null )
					faultString = fault.InnerText;
					
				throw new ELinkException(faultString);
			}

			return xmlOut;
		}

		/// <summary>
		/// Returns a WebResponse object that the server produces for
		/// a soap command.
		/// </summary>
		/// <param name="command">The command to submit.</param>
		/// <param name="sessionId">A session id to use for the command.</param>
		/// <returns>A WebResponse object for the specified command and session.</returns>
		private WebResponse GetSoapResponse( string command, string sessionId )
		{
			// build request body
			string request = BuildSoapRequest(command);
			byte[] byteData = Encoding.UTF8.GetBytes( request );

			// build request header
			HttpWebRequest webRequest = (HttpWebRequest) HttpWebRequest.Create(Server + "/api");
			webRequest.Method = "POST";
			webRequest.ContentLength = byteData.Length;
			webRequest.KeepAlive = false;
			// ConnectionTimeout is in seconds, so 30 becomes 30000 ms for HttpWebRequest.Timeout.
			webRequest.Timeout = ((int) _connectionStringProperties.ConnectionTimeout) * 1000;
			// A null or empty session sends no cookie. GetNewSessionID relies on this to get a
			// fresh id.
			if( sessionId != null && sessionId.Length > 0 )
				webRequest.Headers.Add("Cookie", "S_ID=" + sessionId);

			// write the request
			Stream writer = webRequest.GetRequestStream();
			writer.Write( byteData, 0, byteData.Length );

			// read the response
			WebResponse response = webRequest.GetResponse();
			writer.Close();
			return response;
		}

		/// <summary>
		/// Returns a soap-formatted message for the specified command.
		/// </summary>
		/// <param name="command">The command to make into a soap message.</param>
		/// <returns>A soap-formatted message.</returns>
		private string BuildSoapRequest( string command )
		{
			StringBuilder builder = new StringBuilder();
			// The elink prefix declared here is the one every command body uses, e.g. elink:common
			// and elink:login.
			builder.Append("<SOAP-ENV:Envelope xmlns:SOAP-ENV=\"http://schemas.xmlsoap.org/soap/envelope\" xmlns:elink=\"http://www.elinksuite.com\">\n");
			builder.Append("<SOAP-ENV:Body>\n");
			builder.Append(command);
			builder.Append("</SOAP-ENV:Body>\n");
			builder.Append("</SOAP-ENV:Envelope>\n");
			return builder.ToString();
		}

		protected override void Dispose( bool disposing )
		{
			// Explicitly disposing an open connection sends a logout request over the network.
			if( disposing && State == ConnectionState.Open )
				Close();

			if( _license != null )
			{
				// remove the license when disposed
				_license.Dispose();
				_license = null;
			}

			base.Dispose(disposing);
		}

		/// <summary>
		/// If connection is open, return current session ID.
		/// </summary>
		public string SessionID
		{
			get 
			{
				if( State != ConnectionState.Open )
					throw new InvalidOperationException("The connection is not open.");

				return _sessionId;
			}
		}

		#region ILicensableObject Members

		string ILicensableObject.ComponentCode
		{
			// The code this component reports to the license provider.
			get {return "6346E03BE1B248b3AE865B9E35D70945";}
		}

		#endregion
	}
}
/*
 <soap-env:Envelope xmlns:soap-env="http://schemas.xmlsoap.org/soap/envelope" xmlns:elink="http://www.elinksuite.com">
	<soap-env:Body>
		<elink:common>
			<data type="deleterow" laptarget="PROJ" keys="-1" />
		</elink:common>
	</soap-env:Body>
</soap-env:Envelope>
*/
