using System;
using System.ComponentModel;
using System.Reflection;
using System.Runtime.Serialization;
using RalteRel.ELinkProvider;
using RalteRel.ELinkProvider.Internal;

namespace RalteRel.ELinkProvider.Tests
{
	/// <summary>
	/// The stand-in server that .ci/start/20-elinkserver.sh starts, and connections that begin behind
	/// the licence check: no key exists, so the tests make the connection object without its
	/// constructor and carry on from the steps that follow each check.
	/// </summary>
	internal static class Server
	{
		public const string Address = "http://127.0.0.1:8085/elink.dll";
		public const string Login = "Server=" + Address + ";Database=Sales;User=elink;Password=elink";

		/// <summary>A connection as the constructor leaves it once its licence check is passed, with
		/// a licence that holds no key.</summary>
		public static ELinkConnection Connection( string connectionString ) {
			ELinkConnection connection = (ELinkConnection) FormatterServices.GetUninitializedObject( typeof( ELinkConnection ) );
			GC.SuppressFinalize( connection );
			Set( connection, "_license", new NoKey() );
			Set( connection, "_connectionStringProperties", new ConnectionStringProperties( connectionString ) );
			return connection;
		}

		/// <summary>What Login does after its licence checks: a new session, then elink:login.</summary>
		public static string LogIn( string connectionString ) {
			ELinkConnection connection = Connection( connectionString );
			string sessionId = (string) Call( connection, "GetNewSessionID" );
			Call( connection, "AuthenticateSessionID", sessionId );
			return sessionId;
		}

		/// <summary>An open connection on a logged-in session.</summary>
		public static ELinkConnection Open() {
			ELinkConnection connection = Connection( Login + ";SessionID=" + LogIn( Login ) );
			connection.Open();
			return connection;
		}

		public static object Call( object target, string method, params object[] args ) {
			try {
				return target.GetType().GetMethod( method, BindingFlags.Instance | BindingFlags.NonPublic ).Invoke( target, args );
			} catch( TargetInvocationException e ) {
				throw e.InnerException;
			}
		}

		public static object Get( object target, string field ) {
			return target.GetType().GetField( field, BindingFlags.Instance | BindingFlags.NonPublic ).GetValue( target );
		}

		private static void Set( object target, string field, object value ) {
			target.GetType().GetField( field, BindingFlags.Instance | BindingFlags.NonPublic ).SetValue( target, value );
		}

		private class NoKey : License
		{
			public override string LicenseKey { get { return ""; } }
			public override void Dispose() {}
		}
	}
}
