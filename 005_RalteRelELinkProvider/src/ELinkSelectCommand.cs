/*
 * Runs SQL text against an eLink server. The HTML-encoded text goes into an executesqlquery
 * request, which is sent through an open ELinkConnection. The XML reply becomes a DataTable, with
 * columns taken from the ROWDEFINITION element and rows from the ROW elements. ExecuteReader,
 * ExecuteScalar and ExecuteNonQuery all use that one path, while parameters, transactions, Prepare
 * and Cancel throw NotSupportedException.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Text;
using System.Web;
using System.Xml;

namespace RalteRel.ELinkProvider
{
	/// <summary>
	/// Represents a Transact-SQL statement that is executed against an eLink
	/// database. The statement is executed using the connection specified by
	/// <see cref="Connection"/>.
	/// </summary>
	public sealed class ELinkSelectCommand : System.ComponentModel.Component, IDbCommand
	{
		private ELinkConnection _connection;
		private string _cmdText;
		private int _commandTimeout;
		/// <summary>
		/// Sent as the recordcount attribute of every request.
		/// </summary>
		private int _recordCount=500;
		/// <summary>
		/// Sent as includeblobcontent, lower-cased to "true" or "false".
		/// </summary>
		private bool _includeBlobContent=false;

		public ELinkSelectCommand() {}
		public ELinkSelectCommand(string cmdText) {_cmdText=cmdText;}
		public ELinkSelectCommand(string cmdText, ELinkConnection connection)
		{
			_cmdText = cmdText;
			Connection = connection;
		}

		[DefaultValue(500), Category("Command")]
		public int RecordCount
		{
			get {return _recordCount;}
			set {_recordCount = value;}
		}

		[DefaultValue(false), Category("Command")]
		public bool IncludeBlobContent
		{
			get {return _includeBlobContent;}
			set {_includeBlobContent = value;}
		}

		[Category("Command")]
		public string CommandText
		{
			get {return _cmdText;}
			set {_cmdText = value;}
		}

		[Category("Connection"), Bindable(true)]
		public IDbConnection Connection
		{
			get {return _connection;}
			set
			{
				// Any IDbConnection other than ELinkConnection throws InvalidCastException here,
				// while null is allowed. The connection's timeout is copied once, so later changes
				// to it are not picked up.
				ELinkConnection connection = (ELinkConnection) value;
				_connection = connection;
				if( _connection != null )
					_commandTimeout = _connection.ConnectionTimeout;
			}
		}

		[Browsable(false)]
		public int CommandTimeout
		{
			get {return _commandTimeout;}
			set {_commandTimeout = value;}
		}

		[Browsable(false)]
		public CommandType CommandType
		{
			get {return CommandType.Text;}
			set
			{
				// Only Text is accepted, and assigning Text changes nothing because the getter
				// always returns Text.
				if( value != CommandType.Text )
					throw new NotSupportedException("The CommandType \"" + value.ToString() + "\" is not supported.");
			}
		}

		public void Cancel()
		{
			throw new NotSupportedException("Cancel is not supported.");
		}

		public IDbDataParameter CreateParameter()
		{
			throw new NotSupportedException("Parameters are not supported.");
		}

		public int ExecuteNonQuery()
		{
			DataTable dt = ExecuteCommandText(_cmdText, _recordCount);
			// Returns the number of rows parsed from the reply, not a count of rows changed on the
			// server.
			return dt.Rows.Count;
		}

		public IDataReader ExecuteReader()
		{
			return ExecuteReader(CommandBehavior.Default);
		}

		public IDataReader ExecuteReader(CommandBehavior behavior)
		{
			// The behavior argument is not consulted; the whole result is loaded before the reader
			// is created.
			return new ELinkDataReader(ExecuteCommandText(_cmdText, _recordCount));
		}

		public object ExecuteScalar()
		{
			DataTable dt = ExecuteCommandText(_cmdText, _recordCount);
			// Returns the first column of the first row, or null (not DBNull) when the reply has
			// no rows or no columns.
			if( dt.Columns.Count>0 && dt.Rows.Count>0 )
				return dt.Rows[0][0];
			else
				return null;
		}

		[Browsable(false)]
		public IDataParameterCollection Parameters
		{
			get {throw new NotSupportedException("Parameters are not supported.");}
		}

		public void Prepare()
		{
			throw new NotSupportedException("Prepare is not supported.");
		}

		[Browsable(false)]
		public IDbTransaction Transaction
		{
			get {throw new NotSupportedException("Transactions are not supported.");}
			set {throw new NotSupportedException("Transactions are not supported.");}
		}

		[Browsable(false)]
		public UpdateRowSource UpdatedRowSource
		{
			get {throw new NotSupportedException();}
			set {throw new NotSupportedException();}
		}

		private DataTable ExecuteCommandText( string commandText, int recordCount )
		{
			// The connection must already be open, because nothing here opens it.
			if( _connection == null || _connection.State != ConnectionState.Open )
				throw new InvalidOperationException("Connection must valid and open.");

			System.Text.StringBuilder builder = new System.Text.StringBuilder();
			builder.Append("<elink:common>\n");
			builder.Append("<datacontainer type=\"executesqlquery\" recordcount=\"" + recordCount.ToString() + "\" includeblobcontent=\"" + _includeBlobContent.ToString().ToLower() + "\"><SQL>\n");
			// The SQL is HTML-encoded so that characters such as < and & survive inside the SQL
			// element, e.g. "a < b" becomes "a &lt; b".
			string commandTextPlusParams = HttpUtility.HtmlEncode(commandText);
			builder.Append(commandTextPlusParams);
			builder.Append("\n</SQL><QueryParams /></datacontainer>\n");
			builder.Append("</elink:common>\n");
			XmlDocument xmlOut = _connection.ExecuteSoapCommand(builder.ToString());
			XmlNamespaceManager nsMgr = new XmlNamespaceManager(xmlOut.NameTable);
			nsMgr.AddNamespace("elink","http://www.elinksuite.com");
			DataTable dt = new DataTable();
			// The reply must contain a ROWDEFINITION element. Each of its children becomes one
			// column, in order, so column positions match the field positions used below.
			foreach( XmlNode node in xmlOut.SelectSingleNode("//ROWDEFINITION").ChildNodes )
				dt.Columns.Add(CreateColumn(node));

			XmlNodeList nodes = xmlOut.SelectNodes("//ROW");
			foreach(XmlNode row in nodes)
			{
				DataRow newRow = dt.NewRow();
				int count=0;
				// Fields are matched to columns by position, not by name, so the third child of a
				// ROW fills column 2.
				foreach(XmlNode field in row.ChildNodes)
				{
					// Text that is not null is assigned as a string and converted by the DataRow
					// to the column type, so "42" in an ftInteger column becomes Int32 42.
					if( field.Attributes["ISNULL"] != null )
					{
						// data is not available in xml for this field
						// because it was NULL
						
						// set the datacolumn to a non-null value
						// so that its type will count as valid.
						// If we leave it as DBNULL, it may be set to
						// typeof(object) and that isn't good for data display
						if( dt.Columns[count].DataType == typeof(int) )
							newRow[count]=0;
						else if( dt.Columns[count].DataType == typeof(double) )
							newRow[count]=0;
						else if( dt.Columns[count].DataType == typeof(string) )
							newRow[count]="";
						else
							newRow[count]=DBNull.Value;
					}
					else
						newRow[count] = field.InnerText;

					count++;
				}			
				dt.Rows.Add(newRow);
			}			

			return dt;
		}

		private DataColumn CreateColumn(XmlNode columnNode)
		{
			// The TYPE attribute must exist, and an unrecognised value falls back to String. For
			// example, an element PROJNO with TYPE "ftInteger" gives an Int32 column named PROJNO,
			// whose caption is the element's text.
			string colType = columnNode.Attributes["TYPE"].Value;
			DataColumn dc = new DataColumn(columnNode.Name);
			dc.Caption=columnNode.InnerText;
			switch(colType)
			{
				case "ftString":
					dc.DataType=Type.GetType("System.String");
					break;

				case "ftMemo":
					dc.DataType=Type.GetType("System.String");
					break;

				case "ftBlob":
					dc.DataType=Type.GetType("System.String");
					break;

				case "ftInteger":
					dc.DataType=Type.GetType("System.Int32");
					break;

				case "ftFloat":
					dc.DataType=Type.GetType("System.Double");
					break;

				case "ftDateTime":
					dc.DataType=Type.GetType("System.DateTime");
					break;

				default:
					dc.DataType=Type.GetType("System.String");
					break;
			}

			return dc;
		}
	}
}
