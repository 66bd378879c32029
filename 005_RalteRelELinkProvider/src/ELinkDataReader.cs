/*
 * Reads forward over a DataTable that is already fully loaded. The cursor starts before the first
 * row, Read advances it, and the indexers and typed getters read columns of the current row. Close
 * only sets the flag that IsClosed reports, and there is never more than one result set.
 */
using System;
using System.Data;

namespace RalteRel.ELinkProvider
{
	/// <summary>
	/// Summary description for ELinkDataReader.
	/// </summary>
	public sealed class ELinkDataReader : IDataReader
	{
		private DataTable _table;
		private bool _open = true;
		/// <summary>
		/// -1 means before the first row; rows exist at positions 0 to Rows.Count - 1.
		/// </summary>
		private int _currentPosition=-1;

		internal ELinkDataReader(DataTable table)
		{
			_table = table;
		}

		public int RecordsAffected
		{
			get {return -1;}
		}

		public bool IsClosed
		{
			get {return !_open;}
		}

		public bool NextResult()
		{
			return false;
		}

		public bool Read()
		{
			// The position is incremented before the comparison: on a 2-row table, successive
			// calls move to 0, 1 and 2 and return true, true and false.
			if( (++_currentPosition) >= _table.Rows.Count )
				return false;
			else
				return true;
		}

		public void Close()
		{
			_open=false;
		}

		public int Depth
		{
			get {return 0;}
		}

		public DataTable GetSchemaTable()
		{
			// Builds the standard schema table, with one row per column of the source table.
			DataTable schemaTable;
			using( DataTableReader reader = new DataTableReader(_table) )
				schemaTable = reader.GetSchemaTable();
			return schemaTable;
		}

		public void Dispose() {}

		// IDataRecord = By Name //
		public object this[ string name ]
		{
			get 
			{
				// Access by name or by index is refused before the first Read or after Read has
				// returned false.
				if( _currentPosition < 0 || _currentPosition >= _table.Rows.Count )
					throw new InvalidOperationException("No record is selected.");
				
				return _table.Rows[_currentPosition][name];
			}
		}
		// IDataRecord = By Index //
		public object this[ int i ]
		{
			get 
			{
				if( _currentPosition < 0 || _currentPosition >= _table.Rows.Count )
					throw new InvalidOperationException("No record is selected.");
				return _table.Rows[_currentPosition][i];
			}
		}

		public int GetInt32(int i)
		{
			// The typed getters convert the stored value with Convert, so the string "42" still
			// yields 42, while a DBNull value makes Convert throw InvalidCastException.
			return Convert.ToInt32(_table.Rows[_currentPosition][i]);
		}

		public object GetValue(int i)
		{
			if( _currentPosition < 0 || _currentPosition >= _table.Rows.Count )
				throw new InvalidOperationException("No record is selected.");
			
			if( IsDBNull(i) )
				return DBNull.Value;

			return _table.Rows[_currentPosition][i];
		}

		public bool IsDBNull(int i)
		{
			if( _currentPosition < 0 || _currentPosition >= _table.Rows.Count )
				throw new InvalidOperationException("No record is selected.");

			// A value counts as database null whether the cell holds a null reference or
			// DBNull.Value.
			if( _table.Rows[_currentPosition][i] == null )
				return true;
			
			if( _table.Rows[_currentPosition][i].GetType() == typeof(DBNull) )
				return true;
			else
				return false;
		}

		public long GetBytes(int i, long fieldOffset, byte[] buffer, int bufferOffset, int length)
		{
			throw new NotSupportedException("GetBytes is not supported.");
		}

		public byte GetByte(int i)
		{
			return Convert.ToByte(_table.Rows[_currentPosition][i]);
		}

		public Type GetFieldType(int i)
		{
			return _table.Columns[i].DataType;
		}

		public decimal GetDecimal(int i)
		{
			return Convert.ToDecimal(_table.Rows[_currentPosition][i]);
		}

		public int GetValues(object[] values)
		{
			// The whole row is copied starting at index 0, so the array must hold at least
			// FieldCount items; the return value is the column count.
			_table.Rows[_currentPosition].ItemArray.CopyTo(values, 0);
			return _table.Columns.Count;
		}

		public string GetName(int i)
		{
			return _table.Columns[i].ColumnName;
		}

		public int FieldCount
		{
			get {return _table.Columns.Count;}
		}

		public long GetInt64(int i)
		{
			return Convert.ToInt64(_table.Rows[_currentPosition][i]);
		}

		public double GetDouble(int i)
		{
			return Convert.ToDouble(_table.Rows[_currentPosition][i]);
		}

		public bool GetBoolean(int i)
		{
			return Convert.ToBoolean(_table.Rows[_currentPosition][i]);
		}

		public Guid GetGuid(int i)
		{
			// The value's string form must be in a format that the Guid constructor accepts.
			return new Guid(_table.Rows[_currentPosition][i].ToString());
		}

		public DateTime GetDateTime(int i)
		{
			return Convert.ToDateTime(_table.Rows[_currentPosition][i]);
		}

		public int GetOrdinal(string name)
		{
			foreach( DataColumn column in _table.Columns )
			{
				// The comparison is ordinal and case-sensitive, so "name" does not match a column
				// called "NAME".
				if( column.ColumnName.Equals(name) ) 
					return column.Ordinal;
			}
		
			throw new System.ArgumentException("Column \"" + name + "\" not found.", "name");
                	
		}

		public string GetDataTypeName(int i)
		{
			// This gives the runtime type of the current cell's value, so a null cell gives
			// "System.DBNull".
			return _table.Rows[_currentPosition][i].GetType().ToString();
		}

		public float GetFloat(int i)
		{
			return (float) Convert.ToSingle(_table.Rows[_currentPosition][i]);
		}

		public IDataReader GetData(int i)
		{
			return this;
		}

		public long GetChars(int i, long fieldOffset, char[] buffer, int bufferOffset, int length)
		{
			throw new NotSupportedException("GetChars is not supported.");
		}

		public string GetString(int i)
		{
			return Convert.ToString(_table.Rows[_currentPosition][i]);
		}

		public char GetChar(int i)
		{
			return Convert.ToChar(_table.Rows[_currentPosition][i]);
		}

		public short GetInt16(int i)
		{
			return Convert.ToInt16(_table.Rows[_currentPosition][i]);
		}
	}
}
