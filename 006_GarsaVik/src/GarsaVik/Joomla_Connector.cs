/*
 * Reads and writes Joomla user accounts in MySQL so they match BRAVALIN_Entity contacts. The
 * methods that reach the database share one connection, one command and one adapter built on that
 * command. Each of them therefore sets the command's parameters and text before use, and opens and
 * closes the connection around each statement. ContactFieldTranslations maps entity field names to
 * Joomla columns. UserTableFields and ProfileTableFields decide which table each mapped column is
 * written to. Query results land in named tables of the inherited dataSet1, and ResetTable is
 * called where a read must see only its own rows.
 */
using System;
using System.Collections.Generic;

using System.Collections;
using System.Data;
using MySql.Data.MySqlClient;

namespace GarsaVik
{
    public class Joomla_Connector : Connector
    {
        #region Globals

        #region Global Data for Database Connections
        /// <summary>
        /// Opened and closed around every statement, so no connection stays open between calls.
        /// </summary>
        MySqlConnection MySQLConn;
        /// <summary>
        /// The one command used for every statement. MySQLAdapter wraps it, so its CommandText and
        /// Parameters are also what the adapter's SelectCommand runs.
        /// </summary>
        MySqlCommand MySQLCommand;
        /// <summary>
        /// Its SelectCommand is MySQLCommand itself, so setting MySQLCommand.CommandText before
        /// Fill (as CreateContact does) sets the query that Fill runs.
        /// </summary>
        MySqlDataAdapter MySQLAdapter;
        #endregion

        #region Joomla Database User/ACL table structure
        /// <summary>
        /// Table names are joined straight into the SQL text, so they must be valid MySQL
        /// identifiers.
        /// </summary>
        string UserTable;
        /// <summary>
        /// Mapped column names listed here go into the user-table UPDATE or INSERT. A name in
        /// neither array, such as "id", is never written.
        /// </summary>
        string[] UserTableFields;
        /// <summary>
        /// Holds the profile row, joined to UserTable on matching id values.
        /// </summary>
        string ProfileTable;
        string[] ProfileTableFields;
        /// <summary>
        /// Receives one row per created user, with section 'users', value set to the user id and
        /// name set to the username.
        /// </summary>
        string ACLTable;
        /// <summary>
        /// Receives a row linking the ACL row's aro_id to group '18' when a contact is created.
        /// </summary>
        string ACLGroupMapTable;
        #endregion
        #endregion

        #region Interface Functions
        
        public Joomla_Connector(string ConnectionString, string pUserTable, string pProfileTable, string pACLTable, string pACLGroupMapTable)
        {
            // Only builds the connection object; nothing opens it until a method runs a statement.
            MySQLConn = new MySqlConnection(ConnectionString);

            MySQLCommand = new MySqlCommand();
            MySQLCommand.Connection = MySQLConn;

            // The adapter and the command are the same object underneath, so parameters cleared or
            // added through either name affect both.
            MySQLAdapter = new MySqlDataAdapter(MySQLCommand);

            dataSet1 = new DataSet() ;

            UserTable = pUserTable;
            ProfileTable = pProfileTable;
            ACLTable = pACLTable;
            ACLGroupMapTable = pACLGroupMapTable;

            // Keys are entity field names passed to GetEntityFieldValue; values are Joomla column
            // names. "undefined" marks a field that is not synced.
            ContactFieldTranslations = new Hashtable();
            ContactFieldTranslations["salutationtype"] = "undefined";
            ContactFieldTranslations["firstname"] = "firstname";
            ContactFieldTranslations["phone"] = "undefined";
            ContactFieldTranslations["lastname"] = "lastname";
            ContactFieldTranslations["mobile"] = "undefined";
            ContactFieldTranslations["account_id"] = "undefined";
            ContactFieldTranslations["homephone"] = "undefined";
            ContactFieldTranslations["otherphone"] = "undefined";
            ContactFieldTranslations["title"] = "undefined";
            ContactFieldTranslations["fax"] = "undefined";
            ContactFieldTranslations["department"] = "undefined";
            ContactFieldTranslations["birthday"] = "undefined";
            ContactFieldTranslations["email"] = "email";
            ContactFieldTranslations["assistant"] = "undefined";
            ContactFieldTranslations["yahooid"] = "undefined";
            ContactFieldTranslations["assistantphone"] = "undefined";
            ContactFieldTranslations["donotcall"] = "undefined";
            ContactFieldTranslations["emailoptout"] = "undefined";
            ContactFieldTranslations["assigned_user_id"] = "undefined";
            ContactFieldTranslations["mailingstreet"] = "undefined";
            ContactFieldTranslations["mailingcity"] = "undefined";
            ContactFieldTranslations["mailingstate"] = "undefined";
            ContactFieldTranslations["mailingzip"] = "undefined";
            ContactFieldTranslations["mailingcountry"] = "undefined";
            ContactFieldTranslations["otherstreet"] = "undefined";
            ContactFieldTranslations["othercity"] = "undefined";
            ContactFieldTranslations["otherstate"] = "undefined";
            ContactFieldTranslations["otherzip"] = "undefined";
            ContactFieldTranslations["othercountry"] = "undefined";
            ContactFieldTranslations["description"] = "undefined";
            // Maps to "id", which is in neither field array, so the id is never set from the
            // entity in an UPDATE or INSERT.
            ContactFieldTranslations["externalid"] = "id";
            ContactFieldTranslations["externalcyid"] = "undefined";
            // UpdateContact skips this mapping, so passwords are written only when a contact is
            // created.
            ContactFieldTranslations["password"] = "password";
            ContactFieldTranslations["login"] = "username";
            ContactFieldTranslations["companyname"] = "undefined";
            ContactFieldTranslations["companyemail"] = "undefined";

            // Only email, username and password from ContactFieldTranslations fall in this list.
            // The other names here are never written by this class.
            UserTableFields = new string[] {"name", "username", "email", "password", "usertype"};
            
            // Only firstname and lastname are mapped by ContactFieldTranslations; middlename is
            // never written.
            ProfileTableFields = new string[] { "firstname", "middlename", "lastname" };
        }

        #region Joomla Integration
        // Retrieves contacts updated since the last syncronisation
        public DataTable getUpdatedContacts(string LastSynchString)
        {
            // The literal "0000/00/00 00:00:00" means no sync has happened yet, so every joined
            // row is read. Any other string is compared by MySQL against the two date columns.
            string SQL = "";
            if(LastSynchString.Equals("0000/00/00 00:00:00"))
                SQL = "select * from " + ProfileTable + " inner join " + UserTable + " on " + ProfileTable + ".id = " + UserTable + ".id;" ;
            else
                SQL = "select * from " + ProfileTable + " inner join " + UserTable + " on " + ProfileTable + ".id = " + UserTable + ".id where (lastupdatedate > @LastSynch or registerdate > @LastSynch)";

            try
            {
                MySQLConn.Open();
                // @LastSynch is added even for the unfiltered query; MySQL ignores an unused
                // parameter.
                MySQLAdapter.SelectCommand.Parameters.Clear();
                MySQLAdapter.SelectCommand.Parameters.AddWithValue("@LastSynch", LastSynchString);
                MySQLAdapter.SelectCommand.CommandText = SQL;
                // The "contacts" table is not reset here, so repeated calls add their rows to
                // earlier ones until ResetDataSets clears them.
                MySQLAdapter.Fill(dataSet1, "contacts");
            }
            catch (Exception)
            {
                // Any failure, including a failed Open, gives null rather than an empty table.
                return null;

            }
            finally
            {
                MySQLConn.Close();
            }

            return dataSet1.Tables["contacts"];

        }


        // Resets connector contacts and companies set
        public void ResetDataSets()
        {
            // DataSet.Clear removes the rows of every table but keeps their columns, so later
            // fills reuse the existing schemas.
            dataSet1.Clear();
        }

        public string GetRelatedCyIDFromRow(DataRow Row)
        {
            return "";
        }

        public string GetContactIDFromRow(DataRow Row)
        {
            return Row["id"].ToString();
        }

        public string GetCompanyNameFromRow(DataRow Row)
        {
            return "";
        }

        public string GetCompanyEmailFromRow(DataRow Row)
        {
            return "";
        }
        
        public DateTime GetCompanyModDateFromRow(DataRow Row)
        {
            return new DateTime();
        }

        // returns the Date of the last edit on the contact record
        public DateTime GetContactModDateFromRow(DataRow Row)
        {
            DateTime ModDate = new DateTime();
            // The id from the joined contact row is used to look up the profile's lastupdatedate.
            ModDate = GetModifiedDate(ProfileTable, Row["id"].ToString());

            return ModDate;
        }

        public DateTime GetModifiedDate(string table, string id)
        {
            string TableName = "";
            string IdField = "";
            DateTime ModDate;
            string SQL = "";

            // The query always reads ProfileTable keyed by its id column.
            TableName = ProfileTable;
            IdField = "id";

            // Clearing here also clears MySQLCommand's parameters, since the adapter's
            // SelectCommand is that command.
            MySQLAdapter.SelectCommand.Parameters.Clear();
            MySQLAdapter.SelectCommand.Parameters.AddWithValue("@id", id);
            MySQLAdapter.SelectCommand.CommandText = "select lastupdatedate from "+TableName+" where id = @id";

            try
            {
                MySQLConn.Open();
                MySQLAdapter.Fill(dataSet1, "contmoddate");
                // With no matching row, Rows[0] throws; with a NULL date, the cast throws. Both
                // cases fall through to the catch.
                DataRow Row = dataSet1.Tables["contmoddate"].Rows[0];
                ModDate = (DateTime) Row["lastupdatedate"];
            }
            catch (Exception e)
            {
                // Any failure gives the fixed value 1900-01-01 00:00:00, which sorts before any
                // real edit date.
                ModDate = new DateTime(1900, 1, 1, 0, 0, 0, 0);
            }
            finally
            {
                MySQLConn.Close();
            }
            // Emptied after the read so that the next call's Rows[0] is that call's own row, not a
            // leftover one.
            ResetTable("contmoddate");
            return ModDate;
        }

        public DataTable getRelatedUpdatedCompanies(string LastSynchString, string CompanyID)
        {


            return dataSet1.Tables["none"];
        }

        // returns the field name within Joomla which equates to the one from BRAVALIN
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
        // updates the Joomla contact record with the results of the BRAVALIN contact data
        public string UpdateContact(string ContactID, BRAVALIN_Entity BRAVALINContact)
        {

            string fieldName, fieldVal;
            string nonZero = "0";
            // Both UPDATE statements are built in step, and only columns whose mapped name appears
            // in the matching field array are added to each.
            string UpdateUserSQL = "update " + UserTable + " set ";
            int FieldCountUser = 0;

            string UpdateProfileSQL = "update " + ProfileTable + " set ";
            int FieldCountProfile = 0;

            string search = "0";

            // Parameters are numbered @u0, @u1… for the user table and @p0, @p1… for the profile
            // table, in Hashtable key order. That order is not fixed, but each column is always
            // paired with the parameter added beside it.
            MySQLCommand.Parameters.Clear();

            foreach (string joomlaField in ContactFieldTranslations.Keys)
            {
                try
                {
                    // Skips unsynced fields and the password. Any exception for one field is
                    // swallowed, so that field is left out and the loop goes on.
                    if (!ContactFieldTranslations[joomlaField].Equals("undefined") && !ContactFieldTranslations[joomlaField].Equals("password"))
                    {
                        fieldName = ContactFieldTranslations[joomlaField].ToString();
                        fieldVal = BRAVALINContact.GetEntityFieldValue(joomlaField);


                        search = IsInArray(UserTableFields, fieldName);
                        if (search != "0")
                        {
                            if (FieldCountUser > 0)
                                UpdateUserSQL += ",";

                            // For email and login, this grows the user SQL as "update T set
                            // email=@u0,username=@u1", with the column order following the
                            // Hashtable.
                            UpdateUserSQL += (fieldName + "=@u" + FieldCountUser);
                            MySQLCommand.Parameters.AddWithValue("@u" + FieldCountUser, fieldVal);
                            FieldCountUser++;
                        }

                        search = IsInArray(ProfileTableFields, fieldName);
                        if (search != "0")
                        {
                            if (FieldCountProfile > 0)
                                UpdateProfileSQL += ",";

                            UpdateProfileSQL += (fieldName + "=@p" + FieldCountProfile);
                            MySQLCommand.Parameters.AddWithValue("@p" + FieldCountProfile, fieldVal);
                            FieldCountProfile++;
                        }
                    }
                }
                catch (Exception)
                {

                }

                
            }

            // Both statements share one @ContactID parameter, so the user row and the profile row
            // with that id are updated together.
            UpdateUserSQL = UpdateUserSQL + " where id = @ContactID";
            UpdateProfileSQL = UpdateProfileSQL + " where id = @ContactID";
            MySQLCommand.Parameters.AddWithValue("@ContactID", ContactID);


            try
            {
                MySQLConn.Open();
                // Both UPDATEs go in one ExecuteNonQuery, separated by "; ", which MySQL runs as a
                // multi-statement batch.
                MySQLCommand.CommandText = UpdateUserSQL + "; " + UpdateProfileSQL;
                MySQLCommand.ExecuteNonQuery();
            }
            catch (Exception)
            {

                // Failure text starts with "0:" and carries the SQL that was run. Callers can test
                // for that prefix.
                return "0: An Error occurred during the insert." + MySQLCommand.CommandText;
            }
            finally
            {
                MySQLConn.Close();
            }


            return "Contact successfully updated from BRAVALIN record";

        }

        public string UpdateCompany(string CompanyID, BRAVALIN_Entity BRAVALINCompany)
        {
            return "";
        }

        /// <summary>
        /// Returns the strings "1" or "0" rather than a bool. The match is exact and
        /// case-sensitive.
        /// </summary>
        private string IsInArray(string[] List, string Find)
        {
            int ListSize = List.Length;
            for (int i = 0; i < ListSize; i++)
            {
                if (List[i].Equals(Find))
                    return "1";
            }
            return "0";
        }
        // creates a contact based on the BRAVALIN contact information
        public string CreateContact(BRAVALIN_Entity BRAVALINContact)
        {

            string fieldName, fieldVal;
            string password = "";
            string username = "";

            string Profile_id = "";
            string Acl_Id = "";

            string InsertFields = "insert into " + UserTable + " (";
            string SelectStatement = " values (";
            int FieldCountUser = 0;

            string InsertFieldsProfile = "insert into " + ProfileTable + " (";
            string SelectStatementProfile = " values (";
            int FieldCountProfile = 0;

            string search = "0";
            string SQL = "";
            string ACL_InsertSQL = "";
            string ACL_Values = "";

            string ACL_Update_InsertSQL = "";
            string ACL_Update_Values = "";

            Exception e;

            // From here on, parameters are only added, never cleared. Every later statement in
            // this method sees all earlier parameters, and @ProfileId and @username are reused by
            // the ACL steps.
            MySQLCommand.Parameters.Clear();

            foreach(string joomlaField in ContactFieldTranslations.Keys)
            {
                try
                {
                    // Unlike UpdateContact, the password mapping is included, so the new user row
                    // gets the entity's password value.
                    if (!ContactFieldTranslations[joomlaField].Equals("undefined"))
                    {
                        fieldName = ContactFieldTranslations[joomlaField].ToString();
                        fieldVal = BRAVALINContact.GetEntityFieldValue(joomlaField);
                        
                        // A username or password that is "" or a single space aborts creation. The
                        // throw is caught just below and returns "0" before anything is written.
                        if (fieldName == "password" || fieldName == "username")
                            if (fieldVal == "" || fieldVal == " ")
                            {
                                e = new Exception("username or password field blank, cannot procede");
                                throw (e);
                            }
                                    
                        if (fieldName == "password")
                            password = fieldVal;
                        if (fieldName == "username")
                            username = fieldVal;

                        search = "0";
                        search = IsInArray(UserTableFields, fieldName);
                        if (search != "0")
                        {
                            if (FieldCountUser > 0)
                            {
                                InsertFields += ",";
                                SelectStatement += ",";
                            }

                            InsertFields += fieldName;
                            // Values are passed as parameters, so only the column names are part
                            // of the SQL text.
                            SelectStatement += ("@u" + FieldCountUser);
                            MySQLCommand.Parameters.AddWithValue("@u" + FieldCountUser, fieldVal);
                            FieldCountUser++;
                        }

                        search = "0";
                        search = IsInArray(ProfileTableFields, fieldName);
                        if (search != "0")
                        {
                            if (FieldCountProfile > 0)
                            {
                                InsertFieldsProfile += ",";
                                SelectStatementProfile += ",";
                            }

                            InsertFieldsProfile += fieldName;
                            SelectStatementProfile += ("@p" + FieldCountProfile);
                            MySQLCommand.Parameters.AddWithValue("@p" + FieldCountProfile, fieldVal);
                            FieldCountProfile++;
                        }
                    }
                }
                catch (Exception er)
                {
                    return "0";
                }
            }

            // Every new user row gets gid set to the literal '18'.
            InsertFields += ", gid)";           //dirty hack
            SelectStatement += (", '18')");           //dirty hack


            try
            {
                MySQLConn.Open();
                MySQLCommand.CommandText = InsertFields + SelectStatement;
                MySQLCommand.ExecuteNonQuery();
            }
            catch (Exception erFinal)
            {
                return "0";
            }
            finally
            {
                MySQLConn.Close();
            }
            // The id of the row just inserted is found by reading it back with the same username
            // and password.
            SQL = "select id from "+UserTable+" where username = @username and password=@password";
            MySQLCommand.Parameters.AddWithValue("@username", username);
            MySQLCommand.Parameters.AddWithValue("@password", password);
            // Because MySQLAdapter's SelectCommand is MySQLCommand, this text is the query that
            // the following Fill runs.
            MySQLCommand.CommandText = SQL;
            try
            {
                MySQLConn.Open();
                // Emptied first so Rows[0] below is this lookup's result, not a row left from an
                // earlier contact.
                ResetTable("userid");
                MySQLAdapter.Fill(dataSet1, "userid");

            }
            catch (Exception ef)
            {

            }
            finally
            {
                MySQLConn.Close();
            }

            try
            {
                // No row, or a failed fill, leaves the table empty, so Rows[0] throws and the id
                // becomes "0".
                Profile_id = dataSet1.Tables["userid"].Rows[0]["id"].ToString();
                
            }
            catch(Exception efi)
            {
                Profile_id = "0";
            }

            // Added once and used by the profile insert, the ACL insert and the aro_id lookup that
            // follow.
            MySQLCommand.Parameters.AddWithValue("@ProfileId", Profile_id);

            if (Profile_id != "0")
            {
                // The profile row takes the new user id as both user_id and id, which keeps the id
                // join used by the read methods lined up.
                InsertFieldsProfile += ",user_id, id)";               
                SelectStatementProfile += ",@ProfileId,@ProfileId)";

                try
                {
                    MySQLConn.Open();
                    MySQLCommand.CommandText = InsertFieldsProfile + SelectStatementProfile;
                    MySQLCommand.ExecuteNonQuery();
                }
                catch (Exception erFinal)
                {
                    // Returning "0" here leaves the user row already inserted in place; none of
                    // the steps run in a transaction.
                    return "0";
                }
                finally
                {
                    MySQLConn.Close();
                }

            }

            if (Profile_id != "0")           //dirty hack
            {
                // 'users' is a literal section value; the new user's id and username fill the
                // other two columns.
                ACL_InsertSQL = "Insert Into " + ACLTable + " (section_value, value, name) ";
                ACL_Values = "Values ('users', @ProfileId, @username)";
                try
                {
                    MySQLConn.Open();
                    MySQLCommand.CommandText = ACL_InsertSQL + ACL_Values;
                    MySQLCommand.ExecuteNonQuery();
                }
                catch (Exception erFinal)
                {
                    return "0";
                }
                finally
                {
                    MySQLConn.Close();
                }

            }

            // Finds the aro_id that the ACL insert produced for this user id. It runs even when
            // Profile_id is "0", in which case it searches for value "0".
            SQL = "select aro_id from " + ACLTable + " where value = @ProfileId";
            MySQLCommand.CommandText = SQL;
            try
            {
                MySQLConn.Open();
                ResetTable("ACL_id");
                MySQLAdapter.Fill(dataSet1, "ACL_id");

            }
            catch (Exception ef)
            {

            }
            finally
            {
                MySQLConn.Close();
            }

            try
            {
                // As with the user id, an empty result makes Rows[0] throw, giving "0" and
                // skipping the group mapping.
                Acl_Id = dataSet1.Tables["ACL_id"].Rows[0]["aro_id"].ToString();
            }
            catch (Exception efi)
            {
                Acl_Id = "0";
            }

            if (Acl_Id != "0")           //dirty hack
            {
                // Maps the new ACL row into group '18', the same literal stored in the user row's
                // gid.
                ACL_Update_InsertSQL = "Insert Into " + ACLGroupMapTable + " (group_id, aro_id) ";
                ACL_Update_Values = "Values ('18', @AclId)";
                MySQLCommand.Parameters.AddWithValue("@AclId", Acl_Id);
                try
                {
                    MySQLConn.Open();
                    MySQLCommand.CommandText = ACL_Update_InsertSQL + ACL_Update_Values;
                    MySQLCommand.ExecuteNonQuery();
                }
                catch (Exception erFinal)
                {
                    return "0";
                }
                finally
                {
                    MySQLConn.Close();
                }

            }
            // On success this is the new user id; "0" signals failure at the first steps.
            return Profile_id;
        }


        public string CreateCompany(BRAVALIN_Entity BRAVALINCompany)
        {
            return "";
        }

        // returns the id of the Joomla contact with the given login details
        public string FindExternalContact(string username, string password)
        {
            string StoreVal = "0";
            DataRow Row;

            // An empty username or password is replaced with a fixed placeholder, so a blank
            // credential does not match a stored row whose field is empty.
            if (username.Equals(""))
                username = "nonespecifieddonotmatchme";
            if (password.Equals(""))
                password = "nonespecifieddonotmatchme";

            MySQLAdapter.SelectCommand.Parameters.Clear();
            MySQLAdapter.SelectCommand.Parameters.AddWithValue("@username", username);
            MySQLAdapter.SelectCommand.Parameters.AddWithValue("@password", password);
            // Returns the profile id of the joined row whose username and password both match
            // exactly as stored.
            MySQLAdapter.SelectCommand.CommandText = "select " + ProfileTable + ".id from " + ProfileTable + " inner join " + UserTable + " on " + UserTable + ".id = " + ProfileTable + ".id where username = @username and password = @password";

            try
            {
                MySQLConn.Open();
                // Emptied before filling so Rows[0] is this call's match.
                ResetTable("externalcontact");
                MySQLAdapter.Fill(dataSet1, "externalcontact");
                Row = dataSet1.Tables["externalcontact"].Rows[0];
                StoreVal = Row["id"].ToString();
            }
            catch (Exception)
            {
                // No match, more often than not, ends up here: Rows[0] on an empty table throws,
                // and "0" is returned.
                StoreVal = "0";
            }
            finally
            {
                MySQLConn.Close();
            }

            return StoreVal;
        }

        public string FindExternalCompany(string name, string email)
        {
            return "";
        }

        public string isContactCompanyLink(string idcontact, string idcompany)
        {
            return "0";
        }

        public string AddContactCompanyLink(string idcontact, string idcompany)
        {
            return "";
        }
        #endregion

        #endregion

        #region helper functions

        /// <summary>
        /// Parses text of the form year-month-day hour:minute:second without using culture
        /// settings.
        /// </summary>
        public DateTime ConvertMySQLDate(string DateString)
        {
            DateTime JoomlaDate;
            try
            {
                // Split() with no arguments splits on whitespace. Two spaces in a row give an
                // empty part, which makes the parse below fail.
                string[] DateParts = DateString.Split();

                string DateBit = DateParts[0];
                string[] MonthDay = DateBit.Split('-');
                // Each part goes through int.Parse. A missing part or a non-number throws, as does
                // an out-of-range value when the DateTime is built.
                int Year = int.Parse(MonthDay[0]);
                int Month = int.Parse(MonthDay[1]);
                int Day = int.Parse(MonthDay[2]);

                string TimeBit = DateParts[1];
                string[] Times = TimeBit.Split(':');
                int Hour = int.Parse(Times[0]);
                int Minute = int.Parse(Times[1]);
                int Second = int.Parse(Times[2]);

                JoomlaDate = new DateTime(Year, Month, Day, Hour, Minute, Second, 0);
            }
            catch (Exception e)
            {
                // On any parse failure the current local time is returned, unlike GetModifiedDate,
                // whose fallback is a fixed 1900 date.
                JoomlaDate = new DateTime();
                JoomlaDate = DateTime.Now;
            }
           
            return JoomlaDate;
        }
        #endregion
    }
}
