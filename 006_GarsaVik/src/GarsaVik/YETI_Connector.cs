/*
 * Reads contact, company and learner records from an ODBC database into a shared DataSet, and
 * writes contact-to-company links through the ELink provider. The constructor points two ODBC
 * adapters at one connection and fills three tables that map field names to this database's column
 * names, using "undefined" where no column matches. Each query method sets the text of one
 * adapter's select command, fills a named table of dataSet1 and reads its rows. ODBC parameters
 * added for a query are removed in a finally block so they aren't sent with the next query on the
 * same command. ResetDataSets empties every table between runs.
 */
using System;
using System.Web.Services;
using System.Data;
using System.Collections ;
using System.Xml.Serialization ;
using System.Configuration;


namespace GarsaVik {
	public class YETI_Connector : Connector {
	
		/// <summary>
		/// Set again on each AddContactCompanyLink call; no other method here reads them.
		/// </summary>
		private RalteRel.ELinkProvider.ELinkConnection ELinkConnection;
		private RalteRel.ELinkProvider.ELinkDataAdapter ELinkAdapter;
		private RalteRel.ELinkProvider.InsertEntity ELinkInsert;
		private RalteRel.ELinkProvider.UpdateEntity ELinkUpdate;
		private RalteRel.ELinkProvider.Detail Cy_ContDetail;

		/// <summary>
		/// Both adapters share odbcConnection1. Fill opens a closed connection and closes it
		/// afterwards, so no method here opens it itself.
		/// </summary>
		private System.Data.Odbc.OdbcDataAdapter odbcDataAdapter1;
		private System.Data.Odbc.OdbcDataAdapter odbcDataAdapter2;
		private System.Data.Odbc.OdbcCommand odbcSelectCommand1;
		private System.Data.Odbc.OdbcCommand odbcSelectCommand2;
		private System.Data.Odbc.OdbcConnection odbcConnection1;



		public YETI_Connector(String ConnectionString) {
			
			// The command objects are built once and reused, so every method changes only
			// CommandText and Parameters.
			odbcDataAdapter1 = new System.Data.Odbc.OdbcDataAdapter();
			this.odbcSelectCommand1 = new System.Data.Odbc.OdbcCommand();

			this.odbcDataAdapter2 = new System.Data.Odbc.OdbcDataAdapter();
			this.odbcSelectCommand2 = new System.Data.Odbc.OdbcCommand();
			
			this.odbcConnection1 = new System.Data.Odbc.OdbcConnection();
			this.odbcConnection1.ConnectionString = ConnectionString;
			
			this.odbcDataAdapter1.SelectCommand = this.odbcSelectCommand1;

			this.odbcSelectCommand1.Connection = this.odbcConnection1;


			this.odbcDataAdapter2.SelectCommand = this.odbcSelectCommand2;

			this.odbcSelectCommand2.Connection = this.odbcConnection1;


			
			dataSet1 = new DataSet();
			
			// Each table maps an outside field name to a column of this database. "undefined"
			// marks a field with no column. Several keys share one column: for example,
			// bill_street and ship_street both map to address1, so both addresses come from the
			// same columns.
			ContactFieldTranslations = new System.Collections.Hashtable();
			CompanyFieldTranslations = new System.Collections.Hashtable();
			LearnerFieldTranslations = new System.Collections.Hashtable();
			
			CompanyFieldTranslations["user_name"] = "undefined";
			CompanyFieldTranslations["accountname"] = "name";
			CompanyFieldTranslations["phone"] = "phone_1";
			CompanyFieldTranslations["website"] = "MainWeb";
			CompanyFieldTranslations["fax"] = "fax";
			CompanyFieldTranslations["tickersymbol"] = "undefined";
			CompanyFieldTranslations["otherphone"] = "phone_2";
			CompanyFieldTranslations["email1"] = "MainEmail";
			CompanyFieldTranslations["employees"] = "undefined";
			CompanyFieldTranslations["email2"] = "undefined";
			CompanyFieldTranslations["ownership"] = "undefined";
			CompanyFieldTranslations["rating"] = "undefined";
			CompanyFieldTranslations["industry"] = "undefined";
			CompanyFieldTranslations["siccode"] = "undefined";
			CompanyFieldTranslations["accounttype"] = "undefined";
			CompanyFieldTranslations["annual_revenue"] = "undefined";
			CompanyFieldTranslations["bill_street"] = "address1";
			CompanyFieldTranslations["bill_address"] = "address2";
			CompanyFieldTranslations["bill_city"] = "address3";
			CompanyFieldTranslations["bill_state"] = "post_county";
			CompanyFieldTranslations["bill_code"] = "postcode";
			CompanyFieldTranslations["bill_country"] = "undefined";
			CompanyFieldTranslations["ship_street"] = "address1";
			CompanyFieldTranslations["ship_address"] = "address2";
			CompanyFieldTranslations["ship_city"] = "address3";
			CompanyFieldTranslations["ship_state"] = "post_county";
			CompanyFieldTranslations["ship_code"] = "postcode";
			CompanyFieldTranslations["ship_country"] = "undefined";
			CompanyFieldTranslations["description"] = "undefined";
			CompanyFieldTranslations["externalid"] = "Org_ID";
			
			// Contacts use "postcounty" for the county column, while companies use "post_county".
			ContactFieldTranslations["salutationtype"] = "undefined";
			ContactFieldTranslations["firstname"] = "firstname";
			ContactFieldTranslations["phone"] = "telephone";
			ContactFieldTranslations["lastname"] = "surname";
			ContactFieldTranslations["mobile"] = "mobile";
			ContactFieldTranslations["account_id"] = "undefined";
			ContactFieldTranslations["homephone"] = "telephone2";
			ContactFieldTranslations["otherphone"] = "undefined";
			ContactFieldTranslations["title"] = "jobtype";
			ContactFieldTranslations["fax"] = "fax";
			ContactFieldTranslations["department"] = "undefined";
			ContactFieldTranslations["birthday"] = "undefined";
			ContactFieldTranslations["email"] = "email";
			ContactFieldTranslations["assistant"] = "undefined";
			ContactFieldTranslations["yahooid"] = "undefined";
			ContactFieldTranslations["assistantphone"] = "undefined";
			ContactFieldTranslations["donotcall"] = "undefined";
			ContactFieldTranslations["emailoptout"] = "undefined";
			ContactFieldTranslations["assigned_user_id"] = "undefined";
			ContactFieldTranslations["mailingstreet"] = "address1";
			ContactFieldTranslations["mailingaddress"] = "address2";
			ContactFieldTranslations["mailingcity"] = "address3";
			ContactFieldTranslations["mailingstate"] = "postcounty";
			ContactFieldTranslations["mailingzip"] = "postcode";
			ContactFieldTranslations["mailingcountry"] = "undefined";
			ContactFieldTranslations["otherstreet"] = "address1";
			ContactFieldTranslations["otheraddress"] = "address2";
			ContactFieldTranslations["othercity"] = "address3";
			ContactFieldTranslations["otherstate"] = "postcounty";
			ContactFieldTranslations["otherzip"] = "postcode";
			ContactFieldTranslations["othercountry"] = "undefined";
			ContactFieldTranslations["description"] = "notes";
			ContactFieldTranslations["externalid"] = "id";
			ContactFieldTranslations["externalcyid"] = "undefined";
			ContactFieldTranslations["companyname"] = "undefined";
			ContactFieldTranslations["companyemail"] = "undefined";
			
			// Both phone and homephone map to "telephone" here, while mobile maps to
			// "telephonemobile".
			LearnerFieldTranslations["salutationtype"] = "title";
			LearnerFieldTranslations["firstname"] = "firstname";
			LearnerFieldTranslations["phone"] = "telephone";
			LearnerFieldTranslations["lastname"] = "surname";
			LearnerFieldTranslations["mobile"] = "telephonemobile";
			LearnerFieldTranslations["account_id"] = "undefined";
			LearnerFieldTranslations["homephone"] = "telephone";
			LearnerFieldTranslations["otherphone"] = "undefined";
			LearnerFieldTranslations["title"] = "undefined";
			LearnerFieldTranslations["fax"] = "undefined";
			LearnerFieldTranslations["department"] = "undefined";
			LearnerFieldTranslations["birthday"] = "undefined";
			LearnerFieldTranslations["email"] = "undefined";
			LearnerFieldTranslations["assistant"] = "undefined";
			LearnerFieldTranslations["yahooid"] = "undefined";
			LearnerFieldTranslations["assistantphone"] = "undefined";
			LearnerFieldTranslations["donotcall"] = "undefined";
			LearnerFieldTranslations["emailoptout"] = "undefined";
			LearnerFieldTranslations["assigned_user_id"] = "undefined";
			LearnerFieldTranslations["mailingstreet"] = "address1";
			LearnerFieldTranslations["mailingaddress"] = "address2";
			LearnerFieldTranslations["mailingcity"] = "address3";
			LearnerFieldTranslations["mailingstate"] = "postcounty";
			LearnerFieldTranslations["mailingzip"] = "postcode";
			LearnerFieldTranslations["mailingcountry"] = "undefined";
			LearnerFieldTranslations["otherstreet"] = "address1";
			LearnerFieldTranslations["otheraddress"] = "address2";
			LearnerFieldTranslations["othercity"] = "address3";
			LearnerFieldTranslations["otherstate"] = "postcounty";
			LearnerFieldTranslations["otherzip"] = "postcode";
			LearnerFieldTranslations["othercountry"] = "undefined";
			LearnerFieldTranslations["description"] = "undefined";
			LearnerFieldTranslations["externalid"] = "learner_id";
			LearnerFieldTranslations["externalcyid"] = "undefined";
			
		}



		/// <summary>
		/// Doubles each single quote so a value can sit inside a quoted SQL literal: O'Neil becomes
		/// O''Neil. Null stays null, and string.Format then inserts it as an empty string.
		/// </summary>
		private static String EscapeSqlValue(String value) {
			return value == null ? null : value.Replace("'", "''");
		}

		/// <summary>
		/// Both branches build the same query, so LastSynchString only has to be non-null: a null
		/// value throws on Equals. Limit "25" gives "select top 25 contacts.* from contacts", and
		/// "0" gives no cap. Int32.Parse throws on non-numeric text, so only digits reach the
		/// query.
		/// </summary>
		public DataTable getUpdatedContacts(String LastSynchString, String Limit) {
			String sqlString ;
			if(LastSynchString.Equals("0000/00/00 00:00:00")){
				if(Limit != "0"){
					sqlString = "select top " + Int32.Parse(Limit) + " contacts.* from contacts";
				}else{
					sqlString = "select contacts.* from contacts";
				}
			}else{
				if(Limit != "0"){
					sqlString = "select top " + Int32.Parse(Limit) + " contacts.* from contacts";
				}else{
					sqlString = "select contacts.* from contacts";
				}
			}
			odbcDataAdapter1.SelectCommand.CommandText = sqlString ;
			// Fill adds rows to any existing "contacts" table, so rows from earlier calls remain
			// until ResetDataSets.
			odbcDataAdapter1.Fill(this.dataSet1,"contacts");
			return this.dataSet1.Tables["contacts"];
			
		}

		public DataTable getUpdatedCompanies(String LastSynchString, String Limit) {
			String sqlString ;
			// The all-zero timestamp asks for a full load with no date filter. Any other string is
			// sent as the DateChanged bound.
			if(LastSynchString.Equals("0000/00/00 00:00:00")){
				if(Limit != "0"){
					sqlString = "select top " + Int32.Parse(Limit) + " organisations.* from organisations";
				}else{
					sqlString = "select organisations.* from organisations";
				}
			}else{
				if(Limit != "0"){
					sqlString = "select top " + Int32.Parse(Limit) +" organisations.* from organisations where DateChanged > ?";
				}else{
					sqlString = "select organisations.* from organisations where DateChanged > ?";
				}
				// ODBC binds "?" placeholders by position, so this single parameter fills the one
				// "?" whatever its name.
				odbcDataAdapter1.SelectCommand.Parameters.Add("LastSynch", System.Data.Odbc.OdbcType.VarChar).Value = LastSynchString;
			}
			odbcDataAdapter1.SelectCommand.CommandText = sqlString ;
			try {
				odbcDataAdapter1.Fill(this.dataSet1,"companies");
			} finally {
				// Runs even when Fill throws, so the parameter never stays on the shared command.
				odbcDataAdapter1.SelectCommand.Parameters.Clear();
			}
			return this.dataSet1.Tables["companies"];
			
		}


		public DataTable getUpdatedLearners(String LastSynchString, String Limit) {
			String sqlString ;
			// Same pattern as getUpdatedCompanies, but filters on DateLastModified and fills the
			// "learners" table.
			if(LastSynchString.Equals("0000/00/00 00:00:00")){
				if(Limit != "0"){
					sqlString = "select top " + Int32.Parse(Limit) + " learners.* from learners";
				}else{
					sqlString = "select learners.* from learners";
				}
			}else{
				if(Limit != "0"){
					sqlString = "select top " + Int32.Parse(Limit) +" learners.* from learners where DateLastModified > ?";
				}else{
					sqlString = "select learners.* from learners where DateLastModified > ?";
				}
				odbcDataAdapter1.SelectCommand.Parameters.Add("LastSynch", System.Data.Odbc.OdbcType.VarChar).Value = LastSynchString;
			}
			odbcDataAdapter1.SelectCommand.CommandText = sqlString ;
			try {
				odbcDataAdapter1.Fill(this.dataSet1,"learners");
			} finally {
				odbcDataAdapter1.SelectCommand.Parameters.Clear();
			}
			return this.dataSet1.Tables["learners"];			
		}



		public void ResetDataSets() {
			// DataSet.Clear removes the rows of every table but keeps the columns.
			this.dataSet1.Clear();
		}

		public String GetRelatedCyIDFromRow(DataRow Row){
			// ToString turns a DBNull value into an empty string rather than throwing. The same
			// holds for the other ID getters below.
			return Row["idcompany"].ToString();
		}

		public String GetCompanyIDFromRow(DataRow Row){
			return Row["Org_ID"].ToString();
		}


		public String GetContactIDFromRow(DataRow Row) {
			return Row["id"].ToString();
		}


		public String GetLearnerIDFromRow(DataRow Row) {
			return Row["learner_id"].ToString();
		}

		public String GetCompanyNameFromRow(DataRow Row) {
			return Row["companyname"].ToString();
		}

		public String GetCompanyEmailFromRow(DataRow Row) {
			return Row["email1"].ToString();
		}


		public DateTime GetCompanyModDateFromRow(DataRow Row){
			// The unboxing cast throws if the column holds DBNull or a type other than DateTime.
			return (DateTime)Row["cy_date_mod"];
		}

		public DateTime GetContactModDateFromRow(DataRow Row) {
			return (DateTime)Row["contact_date_mod"];
		}


		public DateTime GetModifiedDate(string table, string id) {
			string db_table = "";
			string db_field = "";
			// "contact" gives table "cont" and key "idcontact". "company" gives "cy" and
			// "idcompany". Any other value leaves both empty, and the template is filled with
			// blanks.
			if ( table == "contact" )
				db_table = "cont" ;
			if ( table == "company" )
				db_table = "cy" ;
			if ( db_table == "cy" )
				db_field = "idcompany" ;
			if ( db_table == "cont" )
				db_field= "idcontact" ;

			string sqlString = System.Configuration.ConfigurationSettings.AppSettings["GetModifiedDateSQL"];

			// Template slots: {0} table, {1} the literal "date_mod", {2} key column, {3} the
			// escaped id. For table "company" and id "42", these are cy, date_mod, idcompany and
			// 42.
			odbcDataAdapter1.SelectCommand.CommandText = string.Format(sqlString,db_table,"date_mod",db_field,EscapeSqlValue(id));
			ResetTable("contmoddate");
			odbcDataAdapter1.Fill(this.dataSet1,"contmoddate");

			DateTime modDate;
      try {
        System.Data.DataRow dr = dataSet1.Tables["contmoddate"].Rows[0];
        modDate = (DateTime)dr["date_mod"];
      } catch (Exception) {
        // Used when no row came back, or when date_mod isn't a DateTime (for example DBNull), so
        // the caller always gets a date.
        modDate = new DateTime(1900,1,1,0,0,0,0);
      }
				return modDate ;
			
		}

		public DataTable getRelatedUpdatedCompanies(string LastSynchString, string CompanyID) {

			// The "CompanyQuery" template takes the sync string as {0} and the company ID as {1}.
			// Both are quote-doubled first.
			string queryString = string.Format(System.Configuration.ConfigurationSettings.AppSettings["CompanyQuery"],EscapeSqlValue(LastSynchString),EscapeSqlValue(CompanyID));
			odbcDataAdapter2.SelectCommand.CommandText = queryString;
			// Uses adapter2 and the "company" table, which getContactsCompanyID also fills and
			// then resets.
			odbcDataAdapter2.Fill(this.dataSet1,"company");
			return this.dataSet1.Tables["company"];
		}

		public String getContactsCompanyID(String idcontact) {
			String queryString = "select org_id from contacts where id = ?";
			odbcDataAdapter2.SelectCommand.CommandText = queryString;
			// A null id is sent as an empty string so the parameter always has a value.
			odbcDataAdapter2.SelectCommand.Parameters.Add("id", System.Data.Odbc.OdbcType.VarChar).Value = idcontact == null ? "" : idcontact;
			try {
				odbcDataAdapter2.Fill(this.dataSet1,"company");
			} finally {
				odbcDataAdapter2.SelectCommand.Parameters.Clear();
			}

      String id;
      try {
        id = dataSet1.Tables["company"].Rows[0]["org_id"].ToString();
      } catch (Exception) {
        // "0" stands for "no company found" when the query returned no row.
        id = "0";
      }
      // DataTable.Reset drops both rows and columns, so the next Fill into "company" rebuilds the
      // schema from its own query.
      this.dataSet1.Tables["company"].Reset();
			return id;
		}


		public String FindExternalContact(String name, String firstname, String email) {
			// this will return empty data set sometimes so we need to change the paramters to something
			// that won't match any data.
			if ( name.Equals("") ) name = "nonespecifieddonotmatchme";
			// A null argument throws here, because Equals is called on it.
			if ( firstname.Equals("")) firstname = "nonespecifieddonotmatchme";
			if ( email.Equals("") ) email = "nonespecifieddonotmatchme" ;

			// Template order: {0} surname, {1} first name, {2} email.
			String queryString = String.Format(System.Configuration.ConfigurationSettings.AppSettings["FindExternalContact"],EscapeSqlValue(name), EscapeSqlValue(firstname), EscapeSqlValue(email));

			odbcDataAdapter1.SelectCommand.CommandText = queryString;
			ResetTable("externalcontact");
			odbcDataAdapter1.Fill(this.dataSet1, "externalcontact");
			// Returns the idcontact of the first matching row, or "0" when nothing matched.
			String returnString = "0";
			try {
				DataRow dr = dataSet1.Tables["externalcontact"].Rows[0];
				returnString = dr["idcontact"].ToString();
			} catch (System.Exception) {
				returnString = "0";
			}
			return returnString;
		}


		public String FindExternalCompany(String name, String email) {
			// Same placeholder substitution as FindExternalContact. Template order is {0} name,
			// {1} email, and the result is the first idcompany or "0".
			if ( name.Equals("") ) name = "nonespecifieddonotmatchme";
			if ( email.Equals("") ) email = "nonespecifieddonotmatchme" ;
			String queryString = String.Format(System.Configuration.ConfigurationSettings.AppSettings["FindExternalCompany"],EscapeSqlValue(name), EscapeSqlValue(email));
			odbcDataAdapter1.SelectCommand.CommandText = queryString;
			ResetTable("externalcompany");
			odbcDataAdapter1.Fill(this.dataSet1, "externalcompany");
			String returnString = "0";
			try {
				DataRow dr = dataSet1.Tables["externalcompany"].Rows[0];
				returnString = dr["idcompany"].ToString();
			} catch (System.Exception) {
				returnString = "0";
			}
			return returnString;
		}

		public String isContactCompanyLink(String idcontact, String idcompany) {

			// Returns "1" if the "CheckCyContLink" query yields at least one row, otherwise "0".
			// The row is fetched only to test that it exists.
			String queryString = String.Format(System.Configuration.ConfigurationSettings.AppSettings["CheckCyContLink"],EscapeSqlValue(idcontact),EscapeSqlValue(idcompany));
			this.odbcDataAdapter1.SelectCommand.CommandText = queryString;
			ResetTable("cycontlink");
			this.odbcDataAdapter1.Fill(this.dataSet1,"cycontlink");
			try {
				DataRow dr = dataSet1.Tables["cycontlink"].Rows[0];
				return "1" ;
			} catch (System.Exception) {
				return "0";
			}
		}

		public String AddContactCompanyLink(String idcontact, String idcompany) {

			// Opens a new ELink connection for each call, using its own connection string from
			// appSettings.
			ELinkConnection = new RalteRel.ELinkProvider.ELinkConnection(System.Configuration.ConfigurationSettings.AppSettings["ElinkConnectionString"]) ;

			// Int64.Parse runs before the try block, so a non-numeric or null ID throws to the
			// caller instead of returning "0".
			ELinkUpdate = new RalteRel.ELinkProvider.UpdateEntity("cont",Int64.Parse(idcontact),this.ELinkConnection);

			Cy_ContDetail = new RalteRel.ELinkProvider.Detail("cy",Int64.Parse(idcompany));
			// Attaches the company ("cy") as a detail of the contact ("cont") record, with
			// relationship KIND set to "0".
			Cy_ContDetail.AddRelationship("KIND","0");

			ELinkUpdate.InsertDetail(Cy_ContDetail);
			try {
				this.ELinkConnection.Open();
				this.ELinkUpdate.Insert();
			} catch (System.Exception ) {
				// Any failure to open or insert is reported as "0". Success returns an empty
				// string, so callers must test for "0" and not for an empty result.
				return "0";
			} finally {
				this.ELinkConnection.Close();
			}

			return "";
		}



	}
}
