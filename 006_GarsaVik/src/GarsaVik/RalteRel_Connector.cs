/*
 * Moves contact and company data between a database read over ODBC and the ELink provider, which
 * receives all writes. Reads fill query templates from app settings with string.Format, doubling
 * quotes in each value first. Their results go into named tables of the shared dataSet1 through
 * two adapters on one connection, and the row getters then read ids, names and dates from those
 * rows. Writes open a fresh ELink connection per call and copy each BRAVALIN_Entity field whose
 * translation is not "undefined" under its mapped name. They return the provider's result as a
 * string, or "0" on failure.
 */
using System;
using System.Collections;
using System.Configuration;
using System.Data;
using System.Data.Odbc;
using System.Net.Mail;
using MySql.Data.MySqlClient;
using GarsaVik;
using RalteRel.ELinkProvider;



namespace GarsaVik

{
	/// <summary>
	/// The two Hashtables filled in the constructor drive every write method. Their keys are the
	/// field names asked of the BRAVALIN_Entity, their values are the ELink field names written,
	/// and the value "undefined" means the field is not sent.
	/// </summary>
	public class RalteRel_Connector : Connector
	{


        /// <summary>
        /// Replaced by a new connection at the start of each write method and closed in that
        /// method's finally block, so no ELink connection stays open between calls.
        /// </summary>
        ELinkConnection ELinkConnection;

        ELinkDataAdapter ELinkAdapter;

        /// <summary>
        /// Set by CreateContact and CreateCompany; it holds the fields of one new record until
        /// Insert is called.
        /// </summary>
        RalteRel.ELinkProvider.InsertEntity ELinkInsert;

        /// <summary>
        /// Set by UpdateContact, UpdateCompany and AddContactCompanyLink for the record whose id
        /// they were given.
        /// </summary>
        RalteRel.ELinkProvider.UpdateEntity ELinkUpdate;

        /// <summary>
        /// Company detail that AddContactCompanyLink attaches to a contact update.
        /// </summary>
        Detail  Cy_ContDetail;




        /// <summary>
        /// Adapter 1 runs every read except the related-company query, which uses adapter 2. Both
        /// commands share odbcConnection1, and Fill opens and closes that connection itself when it
        /// is closed.
        /// </summary>
        private System.Data.Odbc.OdbcDataAdapter odbcDataAdapter1;
        private System.Data.Odbc.OdbcDataAdapter odbcDataAdapter2;

        private System.Data.Odbc.OdbcCommand odbcSelectCommand1;
        private System.Data.Odbc.OdbcCommand odbcSelectCommand2;

		private System.Data.Odbc.OdbcConnection odbcConnection1;

		public RalteRel_Connector()
		{


			this.odbcDataAdapter1 = new System.Data.Odbc.OdbcDataAdapter();
			this.odbcSelectCommand1 = new System.Data.Odbc.OdbcCommand();
			this.odbcDataAdapter2 = new System.Data.Odbc.OdbcDataAdapter();
			this.odbcSelectCommand2 = new System.Data.Odbc.OdbcCommand();
			this.odbcConnection1 = new System.Data.Odbc.OdbcConnection();

			// The ODBC connection string is read once from the ConnectionString app setting, when
			// the object is built.
			this.odbcConnection1.ConnectionString = System.Configuration.ConfigurationSettings.AppSettings["ConnectionString"];
			
			this.odbcDataAdapter1.SelectCommand = this.odbcSelectCommand1;


		
			this.odbcSelectCommand1.Connection = this.odbcConnection1;

			this.odbcDataAdapter2.SelectCommand = this.odbcSelectCommand2;


		
			this.odbcSelectCommand2.Connection = this.odbcConnection1;

			// Every read fills a named table in this one data set, so results of different queries
			// sit side by side until they are cleared.
			this.dataSet1 = new System.Data.DataSet();
			this.ContactFieldTranslations = new Hashtable();
			this.CompanyFieldTranslations = new Hashtable();


																//Here we build the company field translation table.
																//We need to use a translationtable because the naming of the fields is not the same in both systems. We need general naming in our software so we
																//can read from both systems the same way
			this.CompanyFieldTranslations["user_name"] = "undefined";
			this.CompanyFieldTranslations["accountname"] = "name";
			this.CompanyFieldTranslations["phone"] = "phone1";
			this.CompanyFieldTranslations["website"] = "web1";
			this.CompanyFieldTranslations["fax"] = "fax";
			this.CompanyFieldTranslations["tickersymbol"] = "undefined";
			this.CompanyFieldTranslations["otherphone"] = "phone2";
			this.CompanyFieldTranslations["email1"] = "email1";
			this.CompanyFieldTranslations["employees"] = "undefined";
			this.CompanyFieldTranslations["email2"] = "email2";
			this.CompanyFieldTranslations["ownership"] = "undefined";
			this.CompanyFieldTranslations["rating"] = "undefined";
			this.CompanyFieldTranslations["industry"] = "undefined";
			this.CompanyFieldTranslations["siccode"] = "undefined";
			this.CompanyFieldTranslations["accounttype"] = "undefined";
			this.CompanyFieldTranslations["annual_revenue"] = "undefined";
			this.CompanyFieldTranslations["bill_building"] = "building";
			this.CompanyFieldTranslations["bill_street"] =	"street";
			this.CompanyFieldTranslations["bill_city"] = "city";
			this.CompanyFieldTranslations["bill_state"] = "state";
			this.CompanyFieldTranslations["bill_code"] =	"postcode";
			this.CompanyFieldTranslations["bill_country"] =	"country";
			this.CompanyFieldTranslations["bill_address"] =	"otheraddress";
			this.CompanyFieldTranslations["ship_building"] = "undefined";
			this.CompanyFieldTranslations["ship_street"] =	"undefined";
			this.CompanyFieldTranslations["ship_city"] = "undefined";
			this.CompanyFieldTranslations["ship_state"] = "undefined";
			this.CompanyFieldTranslations["ship_code"] = "undefined";
			this.CompanyFieldTranslations["ship_country"] = "undefined";
			this.CompanyFieldTranslations["ship_address"] = "undefined";
			this.CompanyFieldTranslations["description"] = "undefined";
			// externalid maps to idcompany, a target that every write method excludes, so the
			// company id is never written back as a field.
			this.CompanyFieldTranslations["externalid"] = "idcompany";	
			// Contact keys map to ELink names in the same way as the company table; the surname
			// target is renamed again to name when written.
			this.ContactFieldTranslations["salutationtype"] = "title";
			this.ContactFieldTranslations["firstname"] = "firstname";
			this.ContactFieldTranslations["phone"] = "phone1";
			this.ContactFieldTranslations["lastname"] = "surname";
			this.ContactFieldTranslations["mobile"] = "phone3";
			this.ContactFieldTranslations["account_id"] = "undefined";
			this.ContactFieldTranslations["homephone"] = "phone4";
			this.ContactFieldTranslations["otherphone"] = "phone2";
			this.ContactFieldTranslations["title"] = "undefined";
			this.ContactFieldTranslations["fax"] = "fax";
			this.ContactFieldTranslations["department"] = "undefined";
			this.ContactFieldTranslations["birthday"] = "undefined";
			this.ContactFieldTranslations["email"] = "email1";
			this.ContactFieldTranslations["assistant"] = "undefined";
			this.ContactFieldTranslations["yahooid"] ="undefined";	
			this.ContactFieldTranslations["assistantphone"] = "undefined";
			this.ContactFieldTranslations["donotcall"] = "undefined";
			this.ContactFieldTranslations["emailoptout"] = "undefined";
			this.ContactFieldTranslations["assigned_user_id"] = "undefined";
			this.ContactFieldTranslations["mailingbuilding"] = "building";
			this.ContactFieldTranslations["mailingstreet"] ="street";	
			this.ContactFieldTranslations["mailingcity"] = "city";
			this.ContactFieldTranslations["mailingstate"] = "state";
			this.ContactFieldTranslations["mailingzip"] = "postcode";
			this.ContactFieldTranslations["mailingaddress"] = "district";
			this.ContactFieldTranslations["mailingcountry"]= "country";	
			this.ContactFieldTranslations["otherbuilding"] = "undefined";
			this.ContactFieldTranslations["otherstreet"] = "undefined";
			this.ContactFieldTranslations["othercity"] = "undefined";
			this.ContactFieldTranslations["otherstate"] = "undefined";
			this.ContactFieldTranslations["otherzip"] ="undefined";	
			this.ContactFieldTranslations["otheraddress"] = "undefined";
			this.ContactFieldTranslations["othercountry"] = "undefined";
			this.ContactFieldTranslations["description"]= "undefined";	
			// externalid, externalcyid, companyname and companyemail map to targets that the
			// contact write methods skip, so these entries are never sent.
			this.ContactFieldTranslations["externalid"] = "idcontact";																								
			this.ContactFieldTranslations["externalcyid"] = "idcompany";						

			this.ContactFieldTranslations["companyname"] = "companyname";						
			this.ContactFieldTranslations["companyemail"] = "companyemail";						



																										
		}

        //doubles single quotes so a value can be placed inside a quoted sql literal.
        private static string EscapeSqlValue(string value)
        {
            // A null value stays null, and string.Format then puts an empty string into its
            // placeholder.
            if (value == null)
            {
                return null;
            }
            // Example: it's becomes it''s, which SQL reads back as it's inside a quoted literal.
            return value.Replace("'", "''");
        }

        /// <summary>
        /// Get list of contacts updated since provided date
        /// </summary>
        public  DataTable getUpdatedContacts(string LastSynchString)
        {


            string morphoquery ="";

            // LastSynchString must not be null, or Equals throws. The exact value 0000/00/00
            // 00:00:00 selects the FirstSynchQuery template unformatted; any other value is
            // escaped into placeholder {0} of SynchQuery.
            if (LastSynchString.Equals("0000/00/00 00:00:00") == true)
            {
                morphoquery = ConfigurationSettings.AppSettings["FirstSynchQuery"];

            }
            else
            {
                morphoquery = string.Format(ConfigurationSettings.AppSettings["SynchQuery"], EscapeSqlValue(LastSynchString));
            }






			// CommandText is reassigned on every read, so adapter 1 only ever holds the most
			// recent query.
			this.odbcDataAdapter1.SelectCommand.CommandText = morphoquery;
			// No ResetTable call precedes this Fill, so rows from earlier calls remain in the
			// contacts table until ResetDataSets runs.
			this.odbcDataAdapter1.Fill(this.dataSet1,"contacts");


            return dataSet1.Tables["contacts"];
        }

        //this function  will clear the contents of the datasets that this dll uses. This keeps it from having to load all records ever into memory.
        public void ResetDataSets()
        {
            // Removes the rows of every table in dataSet1 but keeps the tables and their columns.
            this.dataSet1.Clear();
        }




		/// <summary>
		/// Funtion that will get the related company id from a contact row.
		/// </summary>
		public string GetRelatedCyIDFromRow(DataRow Row)
		{
			string Value = "";
			// ToString turns a DBNull into an empty string; a row without an idcompany column
			// throws ArgumentException.
			Value = Row["idcompany"].ToString();
			return Value;
		}




		/// <summary>
		/// Funtion that will get the external id from a contact row.
		/// </summary>
		public string GetContactIDFromRow(DataRow Row)
		{
			string Value = "";
			Value = Row["idcontact"].ToString();
			return Value;
		}







		public string GetCompanyNameFromRow(DataRow Row)
		{
			string Value = "";
			Value = Row["companyname"].ToString();
			return Value;
		}



		public string GetCompanyEmailFromRow(DataRow Row)
		{
			string Value = "";
			// Reads the cyemail column, so the row must come from a query that returns that
			// column.
			Value = Row["cyemail"].ToString();
			return Value;
		}


		public System.DateTime GetCompanyModDateFromRow(DataRow Row)
		{
        
            // The cast needs a real DateTime; a DBNull in cy_date_mod throws InvalidCastException
            // to the caller.
            System.DateTime  Value = (DateTime)Row["cy_date_mod"]; 


            return Value;
		}

		public System.DateTime GetContactModDateFromRow(DataRow Row)
		{
			
			
			// Same rule as the company date: a null contact_date_mod throws instead of returning a
			// default.
			System.DateTime  Value = (DateTime )Row["contact_date_mod"]; 
				
			return Value;
		}



		public System.DateTime GetModifiedDate(string table,string id)
		{


			string idfield = "";
			string modtable  = "";
			string cleantable = "";


			// Only "contact" and "company" are recognised. Any other table name leaves cleantable
			// and idfield empty, and those empty strings go into the query template.
			if (table == "contact")
			{
				cleantable = "cont";	
			}

			if (table == "company")
			{
				cleantable = "cy";
			}



			if (cleantable == "cy")
			{
				idfield = "idcompany";
			}

			if (cleantable == "cont")
			{
				idfield = "idcontact";
			}

			// The template receives table prefix, column date_mod, id column and escaped id as {0}
			// to {3}. For table company and id 42 these are cy, date_mod, idcompany and 42.
			this.odbcDataAdapter1.SelectCommand.CommandText = string.Format(ConfigurationSettings.AppSettings["GetModifiedDateSQL"],cleantable,"date_mod",idfield,EscapeSqlValue(id));
			ResetTable("contmoddate");
			this.odbcDataAdapter1.Fill(this.dataSet1,"contmoddate");


			System.DateTime  Value;

			// Rows[0] throws when the query returns no row, and the cast throws on a null date.
			// Either way the method returns 1 January 1900 instead of an exception.
			try
			{
				DataRow Row = dataSet1.Tables["contmoddate"].Rows[0];
				Value = (DateTime )Row["date_mod"]; 
			}
			catch(Exception)
			{
				 Value = new DateTime(1900,1,1,0,0,0,0);
			}
			
			return Value;
		}

		
		
		
		public DataTable getRelatedUpdatedCompanies(string LastSynchString,string CompanyID)
		{


			// LastSynchString goes into {0} and CompanyID into {1} of the CompanyQuery template.
			string morphoquery =  string.Format(ConfigurationSettings.AppSettings["CompanyQuery"],EscapeSqlValue(LastSynchString),EscapeSqlValue(CompanyID));




			this.odbcDataAdapter2.SelectCommand.CommandText = morphoquery;
			// Uses the second adapter, and with no ResetTable call the rows add up in the company
			// table until ResetDataSets clears it.
			this.odbcDataAdapter2.Fill(this.dataSet1,"company");


			return dataSet1.Tables["company"];
		}




        public string TranslateField(string FieldName, string Table)
        {
            if (Table.Equals("contacts"))
            {

            }

            if (Table.Equals("company"))
            {
            }
            return "";
        }





        /// <summary>
        /// This function will take a contact id and a BRAVALIN_Entity. It will then translate the
        /// contact fields and update the contact record.  This will return the result of the update,
        /// or "0" if it failed. Fields that belong to the company or hold ids are not sent.
        /// </summary>
        public string UpdateContact (string ContactID, BRAVALIN_Entity BRAVALINContact)
		{

			// The new connection stays closed while fields are staged and is opened only just
			// before Insert.
			this.ELinkConnection = new ELinkConnection  (ConfigurationSettings.AppSettings["ElinkConnectionString"]);  


			// long.Parse runs outside any try block, so a non-numeric ContactID throws
			// FormatException to the caller rather than returning "0".
			this.ELinkUpdate = new UpdateEntity("cont",long.Parse(ContactID),this.ELinkConnection) ;

      
			string OtherTable, EntityValue;

			string useoftype = "0";


			// Hashtable key order is not defined, so fields are added in no fixed order.
			foreach (string value in ContactFieldTranslations.Keys)
			{
				//Lets skip it if it is marked as undefined, because that means it isn't suppose to go through.


				try
				{
					// An exception while reading or adding one field is swallowed, so that field
					// is skipped and the rest are still staged.
					if ( ( ContactFieldTranslations[value].Equals("undefined") != true)  )
					{ 
                        OtherTable = ContactFieldTranslations[value].ToString(); 

						if (OtherTable.Equals("surname"))
						{
							// The surname target is written under the ELink field name instead.
							this.ELinkUpdate.Add("name",BRAVALINContact.GetEntityFieldValue(value));
						}
						else
						{
							// Company fields and ids are never sent with the contact, so the
							// companyname, companyemail, idcompany and idcontact targets are left
							// out.
							if ( (OtherTable.Equals("companyname") || OtherTable.Equals("companyemail")  || OtherTable.Equals("idcompany") || OtherTable.Equals("idcontact")) != true ) 
							{

								EntityValue = BRAVALINContact.GetEntityFieldValue (value);
								this.ELinkUpdate.Add (OtherTable,EntityValue);
							}


						}
					}

				}
				catch (Exception )
				{


				} 


			}


			try
			{
				this.ELinkConnection.Open();
				// The result of Insert is returned via ToString. An exception from Open or Insert
				// returns "0" instead, and finally closes the connection on both paths.
				useoftype = this.ELinkUpdate.Insert().ToString();
				
			}
			catch (Exception )
			{
				return("0");
			}
			finally
			{
				this.ELinkConnection.Close();

			}




			return (useoftype);


		}



        /// <summary>
        /// Works the same as a UpdateContact but for company.
        /// </summary>
        public string  UpdateCompany (string CompanyID, BRAVALIN_Entity BRAVALINCompany)
		{

			this.ELinkConnection = new ELinkConnection  (ConfigurationSettings.AppSettings["ElinkConnectionString"]);  

			// As in UpdateContact, a non-numeric CompanyID throws FormatException before any try
			// block.
			this.ELinkUpdate = new UpdateEntity("cy",long.Parse(CompanyID),this.ELinkConnection) ;
        
			string OtherTable, EntityValue;

           
            //just create an empty variable so later on we won't crash.
			string useoftype = "0";


			foreach (string value in CompanyFieldTranslations.Keys)
			{
				try
				{
					if ( ( CompanyFieldTranslations[value].Equals("undefined") != true)  )
					{
						OtherTable = CompanyFieldTranslations[value].ToString(); 

						// Companies have no surname rename, since accountname already maps to
						// name; only the company and id targets are filtered out.
						if ( (OtherTable.Equals("companyname") || OtherTable.Equals("companyemail") || OtherTable.Equals("idcompany") || OtherTable.Equals("idcontact")) != true ) 
						{

							EntityValue = BRAVALINCompany.GetEntityFieldValue (value);
							this.ELinkUpdate.Add (OtherTable,EntityValue);
						}

					}

				}
				catch (Exception )
				{


				} 


			}


			try
			{
				this.ELinkConnection.Open();
				useoftype = this.ELinkUpdate.Insert().ToString();
				
			}
			catch (Exception )
			{
				return("0");
			}
			finally
			{
				this.ELinkConnection.Close();

			}


      
			return (useoftype);


		}


        /// <summary>
        /// This function will take a BRAVALIN_Contact and using the connection string it will create the record.
        /// </summary>
        public string CreateContact (BRAVALIN_Entity BRAVALINContact)
		{



			this.ELinkConnection = new ELinkConnection  (ConfigurationSettings.AppSettings["ElinkConnectionString"]);  

			// InsertEntity takes no id. The string returned is whatever Insert returns, or "0"
			// when Open or Insert throws.
			this.ELinkInsert = new InsertEntity("cont",this.ELinkConnection) ;
        
			string OtherTable, EntityValue;

			string useoftype = "0";


			foreach (string value in ContactFieldTranslations.Keys)
			{
				try
				{
					if ( ( ContactFieldTranslations[value].Equals("undefined") != true)  )
					{ 
                        OtherTable = ContactFieldTranslations[value].ToString();
						if (OtherTable.Equals("surname"))
						{
							this.ELinkInsert.Add("name",BRAVALINContact.GetEntityFieldValue(value));
						}
						else
						{
							if ( (OtherTable.Equals("companyname") || OtherTable.Equals("companyemail") || OtherTable.Equals("idcompany") || OtherTable.Equals("idcontact")) != true ) 
							{

								EntityValue = BRAVALINContact.GetEntityFieldValue (value);
								this.ELinkInsert.Add (OtherTable,EntityValue);
							}


						}
					}

				}
				catch (Exception )
				{


				} 


			}



			


			try
			{
				this.ELinkConnection.Open();
				useoftype = this.ELinkInsert.Insert().ToString();
				
			}
			catch (Exception )
			{
				return("0");
			}
			finally
			{
				this.ELinkConnection.Close();

			}


      
			return (useoftype);










		}


              
        /// <summary>
        /// Works just like the CreateContact but for company.
        /// </summary>
        public string CreateCompany (BRAVALIN_Entity BRAVALINCompany)
		{

			this.ELinkConnection = new ELinkConnection  (ConfigurationSettings.AppSettings["ElinkConnectionString"]);  


			// Same steps as CreateContact on the cy table, using the company translations and no
			// surname rename.
			this.ELinkInsert = new InsertEntity("cy",this.ELinkConnection) ;
        
			string OtherTable, EntityValue;
			
            //just create an empty variable for returning in case it fails.
			string useoftype = "0";



			foreach (string value in CompanyFieldTranslations.Keys)
			{
				try
				{
					if ( ( CompanyFieldTranslations[value].Equals("undefined") != true)  )
					{ 
                        OtherTable = CompanyFieldTranslations[value].ToString();
                        if ((OtherTable.Equals("companyname") || OtherTable.Equals("companyemail") || OtherTable.Equals("idcompany") || OtherTable.Equals("idcontact")) != true) { 

                            EntityValue = BRAVALINCompany.GetEntityFieldValue (value);
						    this.ELinkInsert.Add (OtherTable,EntityValue);
                        }

					}

				}
				catch (Exception )
				{


				} 


			}


		
			try
			{
				this.ELinkConnection.Open();
				useoftype = this.ELinkInsert.Insert().ToString();
				
			}
			catch (Exception )
			{
				return("0");
			}
			finally
			{
				this.ELinkConnection.Close();

			}



            return(useoftype);










		}




		/// <summary>
		/// Check if external contact is present
		/// </summary>
		public string FindExternalContact(string name, string firstname,string email)
		{

			// Empty arguments become a fixed marker string before the query is built, so an empty
			// value is never placed into the template. Null arguments throw on Equals.
			if (name.Equals("")){ name= "nonespecifieddonotmatchme";}

			if (firstname.Equals("")){ firstname= "nonespecifieddonotmatchme";}

			if (email.Equals("")) {email = "nonespecifieddonotmatchme";}

			this.odbcDataAdapter1.SelectCommand.CommandText = string.Format(ConfigurationSettings.AppSettings["FindExternalContact"],EscapeSqlValue(name),EscapeSqlValue(firstname),EscapeSqlValue(email));
			ResetTable("externalcontact");
			this.odbcDataAdapter1.Fill(this.dataSet1,"externalcontact");


			string Value = "0";
			

			try
			{
				// When several contacts match, only the first row's idcontact is returned; no row
				// throws here and gives "0".
				DataRow Row = dataSet1.Tables["externalcontact"].Rows[0];

				Value = Row["idcontact"].ToString();
				
			}
			catch (Exception) // if it crashes then no data was returned and we need to just say that we didn't do anything
			{

				Value = "0";

			}

			return (Value);


		}


		/// <summary>
		/// Check if external company is present
		/// </summary>
		public string FindExternalCompany(string name,string email)
		{
			if (name.Equals("")){ name= "nonespecifieddonotmatchme";}


			if (email.Equals("")) {email = "nonespecifieddonotmatchme";}

			this.odbcDataAdapter1.SelectCommand.CommandText = string.Format(ConfigurationSettings.AppSettings["FindExternalCompany"],EscapeSqlValue(name),EscapeSqlValue(email));
			ResetTable("externalcompany");
			this.odbcDataAdapter1.Fill(this.dataSet1,"externalcompany");


			string Value = "0";
			

			try
			{
				DataRow Row = dataSet1.Tables["externalcompany"].Rows[0];

				// As for contacts, the first matching row wins and an empty result gives "0".
				Value = Row["idcompany"].ToString();
				
			}
			catch (Exception) // if it crashes then no data was returned and we need to just say that we didn't do anything
			{

				Value = "0";

			}

			return (Value);





		}





		/// <summary>
		/// Check if a contact is linked to a company
		/// </summary>
		public string isContactCompanyLink(string idcontact,string idcompany)
		{


			// idcontact fills {0} and idcompany {1} of the CheckCyContLink template.
			string cont_cy_query = string.Format(ConfigurationSettings.AppSettings["CheckCyContLink"],EscapeSqlValue(idcontact),EscapeSqlValue(idcompany));


			this.odbcDataAdapter1.SelectCommand.CommandText = cont_cy_query;
			ResetTable("cycontlink");
			this.odbcDataAdapter1.Fill(this.dataSet1,"cycontlink");




			try
			{
				// grab its value
				DataRow Row = dataSet1.Tables["cycontlink"].Rows[0];


				// Any returned row counts as a link, and its values are not read. An empty result
				// throws on Rows[0] and yields "0".
				return "1";
			
			}
			catch (Exception) // if it crashes then no data was returned and we need to just say that we didn't do anything
			{

				return "0";

			}



		}


		/// <summary>
		/// Link a contact to a company by adding a company detail to the contact and saving it.
		/// </summary>
		public  string AddContactCompanyLink(string idcontact,string idcompany)
		{


			this.ELinkConnection = new ELinkConnection  (ConfigurationSettings.AppSettings["ElinkConnectionString"]);  


			// Both ids are parsed before the try block, so non-numeric input throws
			// FormatException to the caller.
			ELinkUpdate = new UpdateEntity("cont",long.Parse(idcontact),this.ELinkConnection) ;
        
 			Cy_ContDetail =  new Detail ("cy",long.Parse(idcompany));

			// The detail carries relationship KIND set to "0" and is attached to the contact
			// update, so a single Insert saves the link.
			Cy_ContDetail.AddRelationship("KIND","0");

			ELinkUpdate.InsertDetail(Cy_ContDetail);


		


			
			
			try
			{
				this.ELinkConnection.Open();
				ELinkUpdate.Insert();
				
			}
			catch (Exception )
			{
				return("0");
			}
			finally
			{
				this.ELinkConnection.Close();

			}





			// Success returns an empty string rather than the Insert result, so callers can
			// recognise failure only by "0".
			return "";



		}



	
	}
}
