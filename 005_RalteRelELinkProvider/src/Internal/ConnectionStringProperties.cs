/*
 * Parses a semicolon-separated Key=Value connection string into typed fields: server URI,
 * database, user, password, session ID and timeout. Parsing runs in each constructor and every
 * time ConnectionString is set. A null or empty string resets every field to its default. Keys go
 * through a StringDictionary, so they match case-insensitively.
 */
using System;
using System.Globalization;
using System.Collections.Specialized;

namespace RalteRel.ELinkProvider.Internal
{
	#region ConnectionStringProperties class
	public class ConnectionStringProperties
	{
		#region Internal attributes
		public const int DEFAULT_CONNECTION_TIMEOUT = 15;

		private String _connectionString;
		private UInt32 _connectionTimeout;
		private ELinkServer _server;
		private String _database;
		private String _user;
		private String _password;
		private String _sessionID;
		#endregion

		#region Constructors
		public ConnectionStringProperties()
		{
			ParseConnectionString(null);
		}

		public ConnectionStringProperties(String connectionString)
		{
			ParseConnectionString(connectionString);
		}
		#endregion

		private void ParseConnectionString(String connectionString)
		{
			if ((connectionString != null) && (connectionString.Length > 0))
			{
				this._connectionString = connectionString;
				StringDictionary dic = new StringDictionary();

				// Parts with no '=' or an empty key, such as a trailing ";", are skipped.
				String[] parts = connectionString.Split(";".ToCharArray());

				foreach(String part in parts)
				{
					String[] pair;
					String attribute;
					String value;

					// Limit 2 keeps any later '=' in the value; for example, "Password=a=b" yields
					// "a=b".
					pair = part.Split("=".ToCharArray(), 2);
					if (pair.Length == 2)
					{
						attribute = pair[0];
						value = pair[1];

						// A repeated key makes Add throw ArgumentException; for example,
						// "User=a;user=b" throws, since keys compare case-insensitively.
						if (attribute.Length > 0) dic.Add(attribute, value);
					}
				}

				#region Server
				if (dic["Server"] != null)
				{
					// A malformed URI becomes ArgumentException, the type LoginDialog catches.
					try { _server = new ELinkServer(new Uri(dic["Server"])); }
					catch (UriFormatException ue) { throw new ArgumentException(ue.Message, ue); }
				}
				else _server = null;
				#endregion

				#region Database
				if (dic["Database"] != null)
				{
					// A present but empty value leaves the field as it was; after "Database=X",
					// setting "Database=" still reports X. A missing key resets the field to "".
					if (dic["Database"] != "")
						_database = dic["Database"];
				}
				else
					_database = "";
				#endregion

				#region User
				if (dic["User"] != null)
				{
					if (dic["User"] != "")
						_user = dic["User"];
				}
				else
					_user = "";
				#endregion

				#region Password
				if (dic["Password"] != null)
				{
					if (dic["Password"] != "") 
						_password = dic["Password"];
				}
				else
					_password = "";
				#endregion

				#region SessionID
				// Unlike the string fields above, a missing session ID becomes null, not "".
				if (dic["SessionID"] != null)
				{
					if (dic["SessionID"] != "") 
						_sessionID = dic["SessionID"];
				}
				else
					_sessionID = null;
				#endregion

				#region ConnectionTimeout

				if (dic["Connection Timeout"] != null)
				{
					// Parsing uses the invariant culture and accepts 0 up to 4294967295. Text such
					// as "-1" or "abc" throws ArgumentException.
					try { _connectionTimeout = UInt32.Parse(dic["Connection Timeout"], CultureInfo.InvariantCulture); }
					catch (OverflowException)	{ throw new ArgumentException("Connection timeout must be a positive integer."); }
					catch (FormatException)	{ throw new ArgumentException("Connection timeout must be a positive integer."); }
				}
				else
					_connectionTimeout = DEFAULT_CONNECTION_TIMEOUT;

				#endregion
			}
			else
			{
				_connectionTimeout = DEFAULT_CONNECTION_TIMEOUT;
				_user = "";
				_password = "";
				_database = "";
				_server = null;
				_connectionString = "";
				_sessionID = null;
			}
		}

		#region Properties
		public String ConnectionString
		{
			set { ParseConnectionString(value); }
			get { return _connectionString; }
		}

		public UInt32 ConnectionTimeout
		{
			get { return _connectionTimeout; }
		}

		public ELinkServer Server
		{
			get { return _server; }
		}

		public String Database
		{
			get { return _database; }
		}

		public String User
		{
			get { return _user; }
		}

		public String Password
		{
			get { return _password; }
		}

		public String SessionID
		{
			get { return _sessionID; }
		}
		#endregion
	}
	#endregion
}
