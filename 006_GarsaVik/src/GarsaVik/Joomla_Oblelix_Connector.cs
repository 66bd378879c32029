/*
 * Moves contact data between BRAVALIN_Entity objects and a MySQL user table joined to a profile
 * table on id. Reads fill named tables of the shared dataSet1. Writes translate each BRAVALIN key
 * through ContactFieldTranslations or CompanyFieldTranslations to a column and route it to a table
 * by the column lists set in the constructor. Entity values are bound as parameters, while table
 * and column names are concatenated into the SQL text. One connection, command and adapter serve
 * every method; each method that runs SQL resets the parameters and opens and closes the
 * connection around its own statements, so calls must not overlap. Most database failures are
 * caught and returned as null, "0" or a fallback date.
 */
using System;
using System.Data;
using MySql.Data.MySqlClient;
using System.Collections;

namespace GarsaVik
{
	public class Joomla_Oblelix_Connector : Connector 
	{
		private MySqlConnection MySQLConn;
		private MySqlCommand MySQLCommand;
		private MySqlDataAdapter MySQLAdapter;
		string UserTable;
		string [] UserTableFields;
		string ProfileTable;
		string [] ProfileTableFields;
		string [] UserTableFieldsCy;
		string [] ProfileTableFieldsCy;
		/// <summary>
		/// ACLTable and ACLGroupMapTable are written only by CreateContact, which adds a row to
		/// each after the user and profile inserts succeed.
		/// </summary>
		string ACLTable;
		string ACLGroupMapTable;

		public Joomla_Oblelix_Connector(string ConnectionString, string pUserTable, string pProfileTable, string pACLTable, string pACLGroupMapTable)
		{
			this.MySQLConn = new MySqlConnection(ConnectionString);
			this.MySQLCommand = new MySqlCommand();
			this.MySQLCommand.Connection = this.MySQLConn;
			// The adapter's SelectCommand is MySQLCommand itself, so setting
			// SelectCommand.CommandText elsewhere changes the same text and parameters that
			// ExecuteNonQuery uses.
			this.MySQLAdapter = new MySqlDataAdapter(this.MySQLCommand);
			this.dataSet1 = new DataSet();
			this.UserTable = pUserTable;
			this.ProfileTable = pProfileTable;
			this.ACLTable = pACLTable;
			this.ACLGroupMapTable = pACLGroupMapTable;

			// Maps BRAVALIN field keys to column names. The value "undefined" means the key has no
			// column, and UpdateContact and CreateContact skip it.
			this.ContactFieldTranslations = new Hashtable();
			this.CompanyFieldTranslations = new Hashtable();
			this.ContactFieldTranslations["salutationtype"]="undefined";
			this.ContactFieldTranslations["firstname"]="firstname";
			this.ContactFieldTranslations["phone"]="cb_telephone";
			this.ContactFieldTranslations["lastname"]="lastname";
			this.ContactFieldTranslations["mobile"]="undefined";
			this.ContactFieldTranslations["account_id"]="undefined";
			this.ContactFieldTranslations["homephone"]="undefined";
			this.ContactFieldTranslations["otherphone"]="undefined";
			this.ContactFieldTranslations["title"]="undefined";
			this.ContactFieldTranslations["fax"]="undefined";
			this.ContactFieldTranslations["department"]="undefined";
			this.ContactFieldTranslations["birthday"]="undefined";
			this.ContactFieldTranslations["email"]="email";
			this.ContactFieldTranslations["assistant"]="undefined";
			this.ContactFieldTranslations["yahooid"]="undefined";
			this.ContactFieldTranslations["assistantphone"]="undefined";
			this.ContactFieldTranslations["donotcall"]="undefined";
			this.ContactFieldTranslations["emailoptout"]="undefined";
			this.ContactFieldTranslations["assigned_user_id"]="undefined";
			this.ContactFieldTranslations["mailingstreet"]="cb_street";
			this.ContactFieldTranslations["mailingcity"]="cb_town";
			this.ContactFieldTranslations["mailingstate"]="undefined";
			this.ContactFieldTranslations["mailingzip"]="cb_postcodezip";
			this.ContactFieldTranslations["mailingcountry"]="undefined";
			this.ContactFieldTranslations["otherstreet"]="undefined";
			this.ContactFieldTranslations["othercity"]="undefined";
			this.ContactFieldTranslations["otherstate"]="undefined";
			this.ContactFieldTranslations["otherzip"]="undefined";
			this.ContactFieldTranslations["othercountry"]="undefined";
			this.ContactFieldTranslations["description"]="undefined";
			this.ContactFieldTranslations["externalid"]="id";
			this.ContactFieldTranslations["externalcyid"]="undefined";
			this.ContactFieldTranslations["password"]="password";
			this.ContactFieldTranslations["login"]="username";	
			this.ContactFieldTranslations["companyname"]="cb_companyname";
			this.ContactFieldTranslations["companyemail"]="undefined";

			// Company keys use the same "undefined" convention. Only the six keys whose columns
			// appear in ProfileTableFieldsCy are written by UpdateCompany: accountname, phone,
			// industry, bill_street, bill_city and bill_code.
			this.CompanyFieldTranslations["user_name"]="undefined";
			this.CompanyFieldTranslations["accountname"]="cb_companyname";
			this.CompanyFieldTranslations["phone"]="cb_telephone";
			this.CompanyFieldTranslations["website"]="undefined";
			this.CompanyFieldTranslations["fax"]="undefined";
			this.CompanyFieldTranslations["tickersymbol"]="undefined";
			this.CompanyFieldTranslations["otherphone"]="undefined";
			this.CompanyFieldTranslations["email1"]="undefined";
			this.CompanyFieldTranslations["employees"]="undefined";
			this.CompanyFieldTranslations["email2"]="undefined";
			this.CompanyFieldTranslations["ownership"]="undefined";
			this.CompanyFieldTranslations["rating"]="undefined";
			this.CompanyFieldTranslations["industry"]="cb_companysector";
			this.CompanyFieldTranslations["siccode"]="undefined";
			this.CompanyFieldTranslations["accounttype"]="undefined";
			this.CompanyFieldTranslations["annual_revenue"]="undefined";
			this.CompanyFieldTranslations["bill_building"]="undefined";
			this.CompanyFieldTranslations["bill_street"]="cb_street";
			this.CompanyFieldTranslations["bill_city"]="cb_town";
			this.CompanyFieldTranslations["bill_state"]="undefined";
			this.CompanyFieldTranslations["bill_code"]="cb_postcodezip";
			this.CompanyFieldTranslations["bill_country"]="undefined";
			this.CompanyFieldTranslations["bill_address"]="undefined";
			this.CompanyFieldTranslations["ship_building"]="undefined";
			this.CompanyFieldTranslations["ship_street"]="undefined";
			this.CompanyFieldTranslations["ship_city"]="undefined";
			this.CompanyFieldTranslations["ship_state"]="undefined";
			this.CompanyFieldTranslations["ship_code"]="undefined";
			this.CompanyFieldTranslations["ship_country"]="undefined";
			this.CompanyFieldTranslations["ship_address"]="undefined";
			this.CompanyFieldTranslations["description"]="undefined";
			this.CompanyFieldTranslations["externalid"]="undefined";
			// A translated column goes into the user-table statement only if it is listed here,
			// and into the profile statement only if it is listed in ProfileTableFields; a column
			// in neither list is dropped. So email and username (from login) go to the user table
			// and cb_telephone to the profile table, while id (from externalid) and cb_companyname
			// are never written for contacts.
			this.UserTableFields = new string [] 
				{"name","username","email","password","usertype"};
			this.ProfileTableFields = new string []
				{"firstname", "middlename", "lastname", "cb_telephone", "cb_town", 
					"cb_postcodezip","cb_street"};
			this.UserTableFieldsCy = new string [] 
				{};
			this.ProfileTableFieldsCy = new string []
				{"cb_companyname","cb_companysector", "cb_town", 
					 "cb_street", "cb_postcodezip","cb_telephone"};


		}


		/// <summary>
		/// Returns the "contacts" table of dataSet1, or null if opening or filling fails. Fill adds
		/// to whatever that table already holds, so rows from earlier calls stay until
		/// ResetDataSets clears them.
		/// </summary>
		public DataTable getUpdatedContacts(string LastSynchString)
		{
			String querystring="";
			this.MySQLCommand.Parameters.Clear();
			// This exact string selects every joined row. Any other value is bound as ?lastsynch
			// and compared with both date columns, so it must be a date-time string MySQL can
			// compare with them. A null argument throws here, outside the try.
			if(LastSynchString.Equals("0000/00/00 00:00:00"))
			{
				querystring = "select * from " + this.ProfileTable + " inner join " + this.UserTable + 
					" on " + this.ProfileTable + ".id = " + this.UserTable + ".id;";
			}
			else
			{
				// ?lastsynch appears twice in the text but is bound once; a row matches if it was
				// updated or registered after that time.
				querystring = "select * from " + this.ProfileTable + " inner join " + 
					this.UserTable + " on " + this.ProfileTable + ".id = " + this.UserTable + 
					".id where (lastupdatedate > ?lastsynch or registerdate > ?lastsynch)";
				this.MySQLCommand.Parameters.Add(new MySqlParameter("?lastsynch", LastSynchString));
			}

			try
			{
				this.MySQLConn.Open();
				this.MySQLAdapter.SelectCommand.CommandText = querystring; 
				this.MySQLAdapter.Fill(this.dataSet1,"contacts");
			}
			catch(System.Exception)
			{
				return null;
			}
			finally
			{
				MySQLConn.Close();
			}
			// The caller gets the table held inside dataSet1, so a later Fill into "contacts" or a
			// ResetDataSets call changes it underneath them.
			return this.dataSet1.Tables["contacts"];
		}

		public void ResetDataSets()
		{
			// DataSet.Clear empties the rows of every table in dataSet1 but keeps the tables and
			// their columns.
			this.dataSet1.Clear();
		}

		/// <summary>
		/// Returns "" whatever the row.
		/// </summary>
		public string GetRelatedCyIDFromRow(DataRow Row)
		{
			return "";
		}

		public string GetContactIDFromRow(DataRow Row)
		{			
			// Row must carry an "id" column, as rows from getUpdatedContacts do; a missing column
			// makes the indexer throw ArgumentException.
			return Row["id"].ToString();
		}

		/// <summary>
		/// Returns "" whatever the row; GetCompanyEmailFromRow below does the same.
		/// </summary>
		public string GetCompanyNameFromRow(DataRow Row)
		{
			return "";
		}

		public string GetCompanyEmailFromRow(DataRow Row)
		{
			return "";
		}
		/// <summary>
		/// Returns DateTime.MinValue for every row.
		/// </summary>
		public System.DateTime GetCompanyModDateFromRow(DataRow Row)
		{
			DateTime modDateTime = new System.DateTime(); 
			return modDateTime;
		}
		
		public System.DateTime GetContactModDateFromRow(DataRow Row)
		{
			System.DateTime modDateTime = new System.DateTime(); 

			// The id is passed as text. GetModifiedDate ignores its table argument and always
			// reads ProfileTable.
			modDateTime = GetModifiedDate(this.ProfileTable, (string) Row["id"].ToString());
			
			return modDateTime;
		}

		/// <summary>
		/// Reads lastupdatedate of the ProfileTable row whose id equals id. It returns the fixed
		/// fallback set in the catch when the query fails, when no row matches (Rows[0] throws), or
		/// when the value cannot be cast.
		/// </summary>
		public System.DateTime GetModifiedDate(String table, String id)
		{
			String Table="";
			String Id="";
			DateTime LastMod = new DateTime();
			string queryString="";

			Table = this.ProfileTable;
			Id = "id";

			// Writing through SelectCommand also sets MySQLCommand.CommandText, since they are one
			// object; the parameters are then replaced with only ?id.
			this.MySQLAdapter.SelectCommand.CommandText = "select lastupdatedate from " + 
				Table + " where id = ?id"; 
			this.MySQLCommand.Parameters.Clear();
			this.MySQLCommand.Parameters.Add(new MySqlParameter("?id", id));
			try
			{
				MySQLConn.Open();
				this.MySQLAdapter.Fill(this.dataSet1,"contmoddate");
				
				DataRow Row = this.dataSet1.Tables["contmoddate"].Rows[0];
				// The value arrives as MySqlDateTime and is converted by its explicit DateTime
				// cast. A NULL column arrives as DBNull, and the cast throws InvalidCastException
				// into the catch.
				LastMod = (DateTime) ((MySql.Data.Types.MySqlDateTime) Row["lastupdatedate"]);
			}
			catch(System.Exception)
			{
				LastMod = new System.DateTime(1900,1,1,0,0,0,0);
			}
			finally
			{
				MySQLConn.Close();
			}
			// Tables returns null when Fill never created "contmoddate". Reset discards the
			// table's rows and columns, so the next call's Rows[0] is that call's row and not one
			// left over from before.
			if(this.dataSet1.Tables["contmoddate"] != null)
			{
				this.dataSet1.Tables["contmoddate"].Reset();
			}
			return LastMod;
		}

		public DataTable getRelatedUpdatedCompanies(string LastSynchString, string CompanyID)
		{
			// The table indexer returns null when dataSet1 holds no table named "none".
			return this.dataSet1.Tables["none"];
		}

		public String TranslateField(String FieldName, String Table) 
		{
			// Both branches are empty, so every call returns "". Table must not be null because
			// Equals is called on it.
			if(Table.Equals("contacts"))
			{
			}
			if(Table.Equals("company"))
			{
			}

			return "";
		}

		/// <summary>
		/// Builds one UPDATE per table from the contact translations and sends both in a single
		/// command. Keys mapped to "undefined" or to the password column are skipped, so the
		/// password is never changed here. A key absent from the entity still sets its column to
		/// "", because GetEntityFieldValue returns "" for it.
		/// </summary>
		public String UpdateContact(String ContactID, BRAVALIN_Entity BRAVALINContact) 
		{
			string BRAVALINField;
			string BRAVALINValue;
			string returnstring = "0";
			string UserQueryString = "update " + this.UserTable + " set ";
			int UserqueryCount = 0;
			string ProfileQueryString = "update " + this.ProfileTable + " set ";
			int ProfilequeryCount = 0;
			string FieldInTable="0";
			ArrayList QueryParameters = new ArrayList();

			// Placeholder indices follow Hashtable enumeration order, which is not the insertion
			// order above. Each placeholder is paired with its value in the same step, so the
			// order does not matter; for example, email then login give "set
			// email=?u0,username=?u1".
			foreach (string Key in ContactFieldTranslations.Keys)
			{
				try
				{
					if(!ContactFieldTranslations[Key].Equals("undefined") && 
						!ContactFieldTranslations[Key].Equals("password"))
					{
						BRAVALINField = ContactFieldTranslations[Key].ToString();
						BRAVALINValue = BRAVALINContact.GetEntityFieldValue(Key);

						FieldInTable = IsInArray(this.UserTableFields, BRAVALINField);
						if(FieldInTable != "0")
						{
							if(UserqueryCount>0)
							{
								UserQueryString += ",";
							}
							UserQueryString += BRAVALINField + "=?u" + UserqueryCount;
							QueryParameters.Add(new MySqlParameter("?u" + UserqueryCount, BRAVALINValue));
							UserqueryCount++;
						}
						FieldInTable = IsInArray(this.ProfileTableFields, BRAVALINField);
						if(FieldInTable != "0")
						{
							if(ProfilequeryCount>0)
							{
								ProfileQueryString += ",";
							}
							ProfileQueryString += BRAVALINField + "=?p" + ProfilequeryCount;
							QueryParameters.Add(new MySqlParameter("?p" + ProfilequeryCount, BRAVALINValue));
							ProfilequeryCount++;
						}
					}
				}
				catch(System.Exception)
				{
				}
			}

			// Both statements filter on the same ?contactid, which is added once after the loop.
			// The u and p prefixes keep the other placeholder names distinct in the combined
			// command.
			UserQueryString += " where id = ?contactid";
			ProfileQueryString += " where id = ?contactid";
			QueryParameters.Add(new MySqlParameter("?contactid", ContactID));

			// lets do the MySQL Queries
			try
			{
				MySQLConn.Open();
				// The two UPDATE statements are joined with "; " and sent as one command text.
				this.MySQLCommand.CommandText = UserQueryString + "; " + ProfileQueryString;
				SetCommandParameters(QueryParameters);
				this.MySQLCommand.ExecuteNonQuery();	
			}
			catch(System.Exception)
			{
				// A failure is reported as text starting with "0:", followed by the SQL with its
				// placeholders rather than the bound values. Success returns a fixed message.
				return "0: An Error occurred during the insert." + MySQLCommand.CommandText;
			}
			finally
			{
				this.MySQLConn.Close();
			}
			return "Contact successfully updated from BRAVALIN record";
		}

		/// <summary>
		/// Writes company fields onto the profile row of the given contact id. Only the profile
		/// statement is sent, with the same skip rules as UpdateContact and "" for absent keys.
		/// </summary>
		public string UpdateCompany(string ContactID, BRAVALIN_Entity BRAVALINCompany)		
		{
			string BRAVALINField;
			string BRAVALINValue;
			string returnstring = "0";
			string UserQueryString = "update " + this.UserTable + " set ";
			int UserqueryCount = 0;
			string ProfileQueryString = "update " + this.ProfileTable + " set ";
			int ProfilequeryCount = 0;
			string FieldInTable="0";
			ArrayList QueryParameters = new ArrayList();

			foreach (string Key in this.CompanyFieldTranslations.Keys)
			{
				try
				{
					if(!CompanyFieldTranslations[Key].Equals("undefined") && 
						!CompanyFieldTranslations[Key].Equals("password"))
					{
						BRAVALINField = this.CompanyFieldTranslations[Key].ToString();
						BRAVALINValue = BRAVALINCompany.GetEntityFieldValue(Key);
						FieldInTable = IsInArray(ProfileTableFieldsCy, BRAVALINField);
						if(FieldInTable != "0")
						{
							if(ProfilequeryCount>0)
							{
								ProfileQueryString += ",";
							}
							ProfileQueryString += BRAVALINField + "=?p" + ProfilequeryCount;
							QueryParameters.Add(new MySqlParameter("?p" + ProfilequeryCount, BRAVALINValue));
							ProfilequeryCount++;
						}
					}
				}
				catch(System.Exception)
				{
				}
			}

			ProfileQueryString += " where id = ?contactid";
			QueryParameters.Add(new MySqlParameter("?contactid", ContactID));

			// lets do the MySQL Queries
			try
			{
				MySQLConn.Open();
				this.MySQLCommand.CommandText = ProfileQueryString;
				SetCommandParameters(QueryParameters);
				this.MySQLCommand.ExecuteNonQuery();	
			}
			catch(System.Exception)
			{
				// Uses the same "0:"-prefixed failure text as UpdateContact.
				return "0: An Error occurred during the insert." + MySQLCommand.CommandText;
			}
			finally
			{
				this.MySQLConn.Close();
			}
			return "Company Details successfully updated from BRAVALIN record";
		}

		/// <summary>
		/// Replaces all parameters on the shared command with the given list. Each method that runs
		/// SQL sets its parameters this way or clears them first, so none carry over between
		/// statements.
		/// </summary>
		private void SetCommandParameters(ArrayList Parameters)
		{
			this.MySQLCommand.Parameters.Clear();
			foreach (MySqlParameter Parameter in Parameters)
			{
				this.MySQLCommand.Parameters.Add(Parameter);
			}
		}

		/// <summary>
		/// Matching is ordinal and case-sensitive. Returns the string "1" when Find is present and
		/// "0" otherwise; callers compare the result against "0".
		/// </summary>
		private String IsInArray(String [] List, String Find)
		{
			int NoStrings = List.Length;

			for(int i = 0; i < NoStrings; i++)
			{
				if(List[i].Equals(Find))
				{
					return "1";
				}
			}
			return "0";
		}
		/// <summary>
		/// Creates a user in six steps: insert the user row, find its id by username and password,
		/// insert the profile row under that id, add an ACL row, find its aro_id, and map that
		/// aro_id to a group. Returns the new id as text, or "0" when a step throws or the id
		/// cannot be found. Each step opens and closes the connection on its own with no
		/// transaction, so rows written by earlier steps remain if a later step returns "0".
		/// </summary>
		public String CreateContact(BRAVALIN_Entity BRAVALINContact) 
		{
			// return 0 for any fail
			// return ContactID for success

			string BRAVALINField;
			string BRAVALINValue;
			string username="";
			string password="";
			string contactid="";
			string gid="";
			string UserQueryString = "insert into " + this.UserTable + " (";
			string UserQueryValuesString = " values (";
			int UserqueryCount = 0;
			string ProfileQueryString = "insert into " + this.ProfileTable + " (";
			string ProfileQueryValuesString = " values (";
			int ProfilequeryCount = 0;
			string FieldInTable="0";
			string commandTextString="";
			string aro_id="";
			string ACLSQLQueryString1 = "";
			string ACLSQLQueryString2 = "";
			string ACLGMSQLQueryString3 = "";
			string ACLGMSQLQueryString4 = "";
			ArrayList UserQueryParameters = new ArrayList();
			ArrayList ProfileQueryParameters = new ArrayList();
			ArrayList QueryParameters;
			System.Exception Error;
			foreach (string Key in ContactFieldTranslations.Keys)
			{
				try
				{
					// Unlike UpdateContact, this includes the password column, and a key absent
					// from the entity still inserts "".
					if(!ContactFieldTranslations[Key].Equals("undefined"))
					{
						BRAVALINField = ContactFieldTranslations[Key].ToString();
						BRAVALINValue = BRAVALINContact.GetEntityFieldValue(Key);
						// The inner if belongs to the outer one, so only the password and username
						// columns are checked. A blank or single-space value, including one
						// missing from the entity, throws into the catch below, which returns "0"
						// before any SQL runs.
						if(BRAVALINField == "password" || BRAVALINField == "username")
							if(BRAVALINValue == "" || BRAVALINValue == " ")
							{
								Error = new System.Exception("username or password field blank, cannot procede");
								throw Error;
							}


						if(BRAVALINField == "password") password = BRAVALINValue;
						if(BRAVALINField == "username") username = BRAVALINValue;

						FieldInTable = "0";
						FieldInTable = IsInArray(UserTableFields, BRAVALINField);
						if(FieldInTable != "0")
						{
							if(UserqueryCount>0)
							{
								UserQueryString += ",";
								UserQueryValuesString += ",";
							}
							UserQueryString += BRAVALINField ;
							UserQueryValuesString += "?u" + UserqueryCount;
							UserQueryParameters.Add(new MySqlParameter("?u" + UserqueryCount, BRAVALINValue));
							UserqueryCount++;
						}
						FieldInTable = "0";
						FieldInTable = IsInArray(ProfileTableFields, BRAVALINField);
						if(FieldInTable != "0")
						{
							if(ProfilequeryCount>0)
							{
								ProfileQueryString += ",";
								ProfileQueryValuesString += ",";
							}
							ProfileQueryString += BRAVALINField;
							ProfileQueryValuesString += "?p" + ProfilequeryCount;
							ProfileQueryParameters.Add(new MySqlParameter("?p" + ProfilequeryCount, BRAVALINValue));
							ProfilequeryCount++;
						}
					}
				}
				catch(System.Exception)
				{
					return "0";
				}
			}
			// The column list always gains gid with a fixed literal, the same literal used as
			// group_id at the end. The leading comma assumes at least one user column was added;
			// email, password and username always supply one with these translations.
			UserQueryString += ", gid)";
			UserQueryValuesString += ", '18')";
			// lets do the MySQL Queries
			try
			{
				MySQLConn.Open();
				this.MySQLCommand.CommandText = UserQueryString + UserQueryValuesString;
				SetCommandParameters(UserQueryParameters);
				this.MySQLCommand.ExecuteNonQuery();	
			}
			catch(System.Exception)
			{
				return "0";
			}
			finally
			{
				this.MySQLConn.Close();
			}

			// find the userid
			commandTextString = "select id from " + this.UserTable  +
				" where username = ?username and password = ?password";
			this.MySQLCommand.CommandText = commandTextString;
			QueryParameters = new ArrayList();
			QueryParameters.Add(new MySqlParameter("?username", username));
			QueryParameters.Add(new MySqlParameter("?password", password));
			SetCommandParameters(QueryParameters);
			try
			{
				MySQLConn.Open();
				this.ResetTable("userid");
				this.MySQLAdapter.Fill(this.dataSet1,"userid");
			}
			catch(System.Exception)
			{
			}
			finally
			{
				MySQLConn.Close();
			}

			// A failed Fill or an empty result makes Rows[0] throw, which gives "0" and skips the
			// profile and ACL inserts.
			try
			{
				contactid = this.dataSet1.Tables["userid"].Rows[0]["id"].ToString();
			}
			catch(System.Exception)
			{
				contactid = "0";
			}
			
			if(contactid != "0")
			{
				// Both user_id and id of the profile row get the user id through one ?contactid
				// placeholder. These equal ids are what getUpdatedContacts and FindExternalContact
				// join on.
				ProfileQueryString += ",user_id, id)";
				ProfileQueryValuesString = ProfileQueryValuesString + 
					",?contactid,?contactid)";
				ProfileQueryParameters.Add(new MySqlParameter("?contactid", contactid));
				
				try
				{
					MySQLConn.Open();
					this.MySQLCommand.CommandText = ProfileQueryString + ProfileQueryValuesString;
					SetCommandParameters(ProfileQueryParameters);
					this.MySQLCommand.ExecuteNonQuery();	
				}
				catch(System.Exception)
				{
					return "0";
				}
				finally
				{
					this.MySQLConn.Close();
				}
			}

			if(contactid != "0")
			{
				ACLSQLQueryString1 = "Insert Into " + ACLTable + " (section_value, value, name) ";
				// The ACL row stores the user id in value and the username in name; section_value
				// is a fixed literal.
				ACLSQLQueryString2 = "Values ('users', ?contactid, ?username)";
				
				try
				{
					MySQLConn.Open();
					this.MySQLCommand.CommandText = ACLSQLQueryString1 + ACLSQLQueryString2;
					QueryParameters = new ArrayList();
					QueryParameters.Add(new MySqlParameter("?contactid", contactid));
					QueryParameters.Add(new MySqlParameter("?username", username));
					SetCommandParameters(QueryParameters);
					this.MySQLCommand.ExecuteNonQuery();	
				}
				catch(System.Exception)
				{
					return "0";
				}
				finally
				{
					this.MySQLConn.Close();
				}
			}

			// find the acl id
			commandTextString = "select aro_id from " + this.ACLTable  +
				" where value = ?contactid";
			this.MySQLCommand.CommandText = commandTextString;
			QueryParameters = new ArrayList();
			QueryParameters.Add(new MySqlParameter("?contactid", contactid));
			SetCommandParameters(QueryParameters);
			try
			{
				MySQLConn.Open();
				this.ResetTable("ACL_id");
				this.MySQLAdapter.Fill(this.dataSet1,"ACL_id");
			}
			catch(System.Exception)
			{
			}
			finally
			{
				MySQLConn.Close();
			}
			try
			{
				aro_id = this.dataSet1.Tables["ACL_id"].Rows[0]["aro_id"].ToString();
			}
			catch(System.Exception)
			{
				aro_id = "0";
			}
			// If no aro_id is found, the group mapping is skipped and the method still returns
			// contactid.
			if(aro_id != "0")
			{
				ACLGMSQLQueryString3 = "Insert Into " + ACLGroupMapTable + " (group_id, aro_id) ";
				ACLGMSQLQueryString4 = "Values ('18', ?aro_id)";
				
				try
				{
					MySQLConn.Open();
					this.MySQLCommand.CommandText = ACLGMSQLQueryString3 + ACLGMSQLQueryString4;
					QueryParameters = new ArrayList();
					QueryParameters.Add(new MySqlParameter("?aro_id", aro_id));
					SetCommandParameters(QueryParameters);
					this.MySQLCommand.ExecuteNonQuery();	
				}
				catch(System.Exception)
				{
					return "0";
				}
				finally
				{
					this.MySQLConn.Close();
				}
			}
			return contactid;
		}


		/// <summary>
		/// Returns "" without touching the database.
		/// </summary>
		public String CreateCompany(BRAVALIN_Entity BRAVALINCompany)
		{
			return "";
		}


		/// <summary>
		/// Returns the id of a user whose username and password both match and who has a profile
		/// row, else "0". Empty arguments are replaced with a placeholder so that blank credentials
		/// do not match rows whose columns are empty. A null argument throws before the query runs.
		/// </summary>
		public String FindExternalContact(string username, string password)
		{
			string contactid = "0";
			DataRow Row;

			if(username.Equals("")) username = "nonespecifieddonotmatchme";
			if(password.Equals("")) password = "nonespecifieddonotmatchme";
			this.MySQLAdapter.SelectCommand.CommandText = "select " + ProfileTable + ".id from " + ProfileTable + 
				" inner join " + UserTable + " on " + UserTable + ".id = " + ProfileTable + 
				".id where username = ?username and password = ?password"; 
			this.MySQLCommand.Parameters.Clear();
			this.MySQLCommand.Parameters.Add(new MySqlParameter("?username", username));
			this.MySQLCommand.Parameters.Add(new MySqlParameter("?password", password));
			try
			{
				this.MySQLConn.Open();
				this.ResetTable("externalcontact");
				this.MySQLAdapter.Fill(this.dataSet1,"externalcontact");
				Row = this.dataSet1.Tables["externalcontact"].Rows[0];
				contactid = Row["id"].ToString();
			}
			catch(System.Exception)
			{
				contactid = "0";
			}
			finally
			{
				MySQLConn.Close();
			}
			return contactid;
		}

		public String FindExternalCompany(string name, string email)
		{
			return "";
		}

		/// <summary>
		/// Always returns "0", so no contact-company link is ever reported.
		/// </summary>
		public String isContactCompanyLink(string idcontact, string idcompany)
		{
			return "0";
			
		}

		public String AddContactCompanyLink(string idcontact, string idcompany)
		{
			return "";
			
		}
		/// <summary>
		/// Parses "year-month-day hour:minute:second", splitting on spaces, then '-' and ':'.
		/// Anything else falls back to DateTime.Now. For example, "12:30:45.5" fails int.Parse on
		/// "45.5", and an all-zero date fails the DateTime constructor because month and day must
		/// be at least 1.
		/// </summary>
		public DateTime ConvertMySQLDate(String DateString)
		{
			DateTime Dt = new System.DateTime();
			try
			{
				string [] dateparts;
				string [] timeparts;
				int day, mon, year;
				int hour, min, sec;
				dateparts = DateString.Split(' ');
				string dt = dateparts[0];
				string [] ymd = dt.Split('-');
				year = int.Parse(ymd[0]);
				mon = int.Parse(ymd[1]);
				day = int.Parse(ymd[2]);
				string tm = dateparts[1];
				timeparts = tm.Split(':');
				hour = int.Parse(timeparts[0]);
				min = int.Parse(timeparts[1]);
				sec = int.Parse(timeparts[2]);

				Dt = new DateTime(year, mon, day, hour, min, sec, 0);
			}
			catch(Exception)
			{
				Dt = new DateTime();
				Dt = DateTime.Now;
			}
			return Dt;
		}
	}
}
