/*
 * Deletes one row on the eLink server: Target, Key and Connection are set through the constructor
 * or the properties, then Delete checks all three and sends a single deleterow command over the
 * connection.
 */
namespace RalteRel.ELinkProvider
{
	//********** Class DeleteEntity *************

	public class DeleteEntity
	{
		private string _target;
		private ELinkConnection _connection;
		protected long _key = 0;

		public DeleteEntity() {}

		public DeleteEntity(string target, long key, ELinkConnection connection )
		{
			_key = key;
			Target = target;
			Connection = connection;
		}

		public string Target
		{
			get {return _target;}
			// The name is stored upper-cased, so "proj" and "PROJ" address the same target; null
			// clears it, and Delete then rejects it.
			set
			{
				if( value != null )
					_target = value.ToUpper();
				else
					_target = null;
			}
		}

		public long Key
		{
			get {return _key;}
			set {_key = value;}
		}

		public ELinkConnection Connection
		{
			get {return _connection;}
			set {_connection = value;}
		}

		public void Delete()
		{
			// make sure target name has been set
			if( _target == null || _target.Length == 0 )
				throw new System.InvalidOperationException("Target property has not been initialized.");
		
			// make sure connection has been set
			if( _connection == null )
				throw new System.InvalidOperationException("Connection property has not been initialized.");

			// make sure entity key has been set
			if( _key <= 0 )
				throw new System.InvalidOperationException("Key property has not been initialized.");
			
			// With Target "proj" and Key 1435 the element reads laptarget="PROJ" keys="1435";
			// ExecuteSoapCommand wraps it in the SOAP envelope and throws ELinkException if the
			// server returns a fault.
			System.Text.StringBuilder command = new System.Text.StringBuilder();
			command.AppendFormat("<elink:common>\n");
			command.AppendFormat("<data type=\"deleterow\" laptarget=\"{0}\" keys=\"{1}\" />\n", _target, _key );
			command.AppendFormat("</elink:common>\n");
			_connection.ExecuteSoapCommand( command.ToString() );
		}
	}
}
