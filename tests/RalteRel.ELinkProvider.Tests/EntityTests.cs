/*
 * Writes entities through InsertEntity, UpdateEntity and DeleteEntity, then reads them back with
 * SQL through ELinkSelectCommand, either by its reader or by an ELinkDataAdapter filling a
 * DataSet. Each test opens its own connection and creates the rows it reads, with unique or fixed
 * names. This checks type mapping, escaping of values, links between entities, attachments, users
 * and deletion.
 */
using System;
using System.Data;
using System.Text;
using Xunit;
using RalteRel.ELinkProvider;

namespace RalteRel.ELinkProvider.Tests
{
	public class EntityTests
	{
		/// <summary>
		/// Inserts a "cy" entity with only a name and returns the key Insert gives, for use in
		/// later SQL.
		/// </summary>
		private static long NewCompany( ELinkConnection connection, string name ) {
			InsertEntity company = new InsertEntity( "cy", connection );
			company.Add( "name", name );
			return company.Insert();
		}

		[Fact]
		public void SelectReadsRowsThroughTheReaderAndTheAdapter() {
			ELinkConnection connection = Server.Open();
			string name = "Select " + Guid.NewGuid();
			long key = NewCompany( connection, name );

			// The reader works on the command's own connection; GetSchemaTable lists one row per
			// selected column.
			IDataReader reader = new ELinkSelectCommand( "select idcompany, name from cy where idcompany = " + key, connection ).ExecuteReader();
			Assert.Equal( "name", reader.GetSchemaTable().Rows[1]["ColumnName"] );
			Assert.True( reader.Read() );
			// The key is a long, but the column is read as an int, so the comparison casts it.
			Assert.Equal( (int) key, reader.GetInt32( 0 ) );
			Assert.Equal( name, reader.GetString( reader.GetOrdinal( "name" ) ) );
			Assert.False( reader.Read() );

			Assert.Equal( name, Select( connection, "select name from cy where idcompany = " + key ).Rows[0]["name"] );
		}

		[Fact]
		public void SelectMapsColumnTypesAndNulls() {
			ELinkConnection connection = Server.Open();
			DataTable table = Select( connection, "select idcompany, reference, city, date_mod, 2.5e0 as f, count(*) as n, cast(null as datetime) as d, "
				+ "cast('x' as binary) as b, cast('t' as char(10000)) as m from cy where idcompany = " + NewCompany( connection, "Types" ) );
			Type[] types = new Type[table.Columns.Count];
			for( int i = 0; i < types.Length; i++ )
				types[i] = table.Columns[i].DataType;
			// The expected mapping: integer columns and 2.5e0 come back as int and double,
			// count(*), binary and a 10000-character char come back as string, and a null datetime
			// keeps the DateTime type.
			Assert.Equal( new[] { typeof( int ), typeof( int ), typeof( string ), typeof( DateTime ), typeof( double ), typeof( string ), typeof( DateTime ), typeof( string ), typeof( string ) }, types );
			// On a freshly inserted row: reference reads 0, city reads "", the count reads "1",
			// the null date reads DBNull, binary reads "", and the wide char is trimmed to "t".
			Assert.Equal( new object[] { 0, "", 2.5, "1", DBNull.Value, "", "t" }, new object[] { table.Rows[0]["reference"], table.Rows[0]["city"], table.Rows[0]["f"],
				table.Rows[0]["n"], table.Rows[0]["d"], table.Rows[0]["b"], table.Rows[0]["m"] } );
			// The modification date is only checked to be within the last hour.
			Assert.True( DateTime.Now - (DateTime) table.Rows[0]["date_mod"] < TimeSpan.FromHours( 1 ) );
		}

		[Fact]
		public void InsertAndUpdateWithDetailsAttachmentsUsersAndReference() {
			ELinkConnection connection = Server.Open();
			long company = NewCompany( connection, "Link & Co" );
			InsertEntity contact = new InsertEntity( "cont", connection );
			// The quote and angle brackets must survive the request unchanged, which the final
			// select confirms.
			contact.Add( "name", "O'Brien <x>" );
			contact.Add( "email1", "ob@example.com" );
			contact.AddAttachment( "notes.txt", Encoding.UTF8.GetBytes( "hello" ) );
			contact.AddUser( 1 );
			// The reference set here reads back as 7.
			contact.Reference = 7;
			long key = contact.Insert();
			Assert.True( key > 0 );

			UpdateEntity update = new UpdateEntity( "cont", key, connection );
			update.Add( "city", "Bern" );
			Detail detail = new Detail( "cy", company );
			detail.AddRelationship( "KIND", "0" );
			// Links the contact to the "cy" entity with KIND set to "0", and this is done as part
			// of the update.
			update.InsertDetail( detail );
			// Insert on an update returns the key of the entity being updated.
			Assert.Equal( key, update.Insert() );

			DataTable row = Select( connection, "select c.name, c.city, c.reference, l.kind, a.path, u.iduser from cont c join cont_cy l on l.idcontact = c.idcontact "
				+ "join attachments a on a.target = 'cont' and a.targetkey = c.idcontact join entityusers u on u.target = 'cont' and u.targetkey = c.idcontact "
				+ "where c.idcontact = " + key + " and l.idcompany = " + company );
			Assert.Equal( new object[] { "O'Brien <x>", "Bern", 7, "0", "notes.txt", 1 }, row.Rows[0].ItemArray );
		}

		[Fact]
		public void DeleteRemovesTheEntity() {
			ELinkConnection connection = Server.Open();
			long key = NewCompany( connection, "Deleted" );
			new DeleteEntity( "cy", key, connection ).Delete();
			Assert.Equal( 0, Select( connection, "select idcompany from cy where idcompany = " + key ).Rows.Count );
		}

		/// <summary>
		/// Fills a fresh DataSet and returns its first table.
		/// </summary>
		private static DataTable Select( ELinkConnection connection, string sql ) {
			ELinkDataAdapter adapter = new ELinkDataAdapter();
			adapter.SelectCommand = new ELinkSelectCommand( sql, connection );
			DataSet dataSet = new DataSet();
			adapter.Fill( dataSet );
			return dataSet.Tables[0];
		}
	}
}
