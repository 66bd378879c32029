/*
 * Wraps a remote service client in a class whose methods look up, create and update company,
 * contact and learner records, exchange external ids, and read or write synchronization dates.
 * Most methods pass their arguments straight to one client call and return its string result. The
 * DataRow overloads first read each value through GetFieldValue. GetFieldValue maps a logical
 * field name to a column name using one of three translation tables, and it turns any failure into
 * an empty string. Those overloads then join building, street and address parts into one address
 * line, send the update, and finally record the external id against the id the service returned.
 * The client and the tables are set once in a constructor, and every later call reads them.
 */
namespace GarsaVik
{
	using System.Runtime.CompilerServices;
    using System;
    using System.Collections;
    using System.Data;

    /// <summary>
    /// Holds no state besides the client and the three translation tables, so once constructed an
    /// instance can serve its calls in any order.
    /// </summary>
    public class GarsaVik
    {
        /// <summary>
        /// Maps a logical contact field name (key) to the name of the DataRow column that holds it
        /// (value). GetFieldValue reads it for table "contact". It stays null when the one-argument
        /// constructor is used.
        /// </summary>
        private Hashtable ContactFieldTranslations;
        /// <summary>
        /// Same key-to-column mapping as the contact table, used when GetFieldValue is asked for
        /// table "company".
        /// </summary>
        private Hashtable CompanyFieldTranslations;
        /// <summary>
        /// Same key-to-column mapping, used for table "learner"; updateBRAVALINLearner reads most
        /// of its fields through it.
        /// </summary>
        private Hashtable LearnerFieldTranslations;
        /// <summary>
        /// Public client used by every service call; both constructors set its Url, and since the
        /// field is public, callers can replace or reconfigure it later.
        /// </summary>
        public ocrmsoap proxy;

        /// <summary>
        /// Keeps references to the three Hashtables rather than copies, so later changes to a
        /// passed table change the lookups made here.
        /// </summary>
        public GarsaVik(Hashtable Contact, Hashtable Company, Hashtable Learner, string SoapURL)
        {
            this.proxy = new ocrmsoap();
            this.proxy.Url = SoapURL;
            this.ContactFieldTranslations = Contact;
            this.CompanyFieldTranslations = Company;
            this.LearnerFieldTranslations = Learner;
        }

        /// <summary>
        /// Sets only the client and its Url. The translation tables stay null, so every lookup
        /// inside GetFieldValue throws and falls back to the fixed column name used for unknown
        /// fields.
        /// </summary>
        public GarsaVik(string SoapURL)
        {
            this.proxy = new ocrmsoap();
            this.proxy.Url = SoapURL;
            try
            {
                this.proxy.Url = SoapURL;
            }
            catch (Exception)
            {
            }
        }

        public string getCompanyDetails(string CompanyID)
        {
            return this.proxy.bravalin_retrieve_company_details(CompanyID);
        }

        public string getCompanyID(string Name, string Email)
        {
			string result;
			// Replace removes every occurrence of "NEWACCOUNT" from the service's reply, wherever
			// it appears. A reply made only of that text comes back as an empty string, and a null
			// reply makes Replace throw to the caller.
			result = this.proxy.bravalin_retrieve_account_id_nocreate(Name, Email).Replace("NEWACCOUNT", "");
			return result;
        }

        public string getCompanyIDByPostcode(string Name, string Postcode)
        {
			string result;
			// Applies the same removal of "NEWACCOUNT" as getCompanyID, but the service matches
			// the account by name and postcode instead of email.
			result = this.proxy.bravalin_retrieve_account_id_postcode(Name, Postcode).Replace("NEWACCOUNT", "");
			return result;
        }

        public string getCompanyIDFromExternalID(string ForeignKey, string App)
        {
            // Converts the client's result with ToString, so callers get a string whatever type
            // the client returns.
            return this.proxy.bravalin_retrieve_account_id_from_externalid(ForeignKey, App).ToString();
        }

        public string getContactDetails(string ContactID)
        {
            return this.proxy.bravalin_retrieve_contact_details(ContactID);
        }

        public string getContactDetailsWithExternal(string ContactID, string app)
        {
            return this.proxy.bravalin_retrieve_contact_details_with_external(ContactID, app);
        }

        /// <summary>
        /// Takes the id of the first contact the service returns. If no contact comes back,
        /// indexing rows[0] throws, and the exception reaches the caller.
        /// </summary>
        public string getContactFromEmail(string username, string email)
        {
            contact_detail[] rows = this.proxy.contact_by_email(username, email);
            string ContactID = rows[0].id;
            return ContactID;
        }

        /// <summary>
        /// Reads last name, first name and email from Row through the contact table, each
        /// defaulting to "" on failure, and asks the service for the matching contact id.
        /// </summary>
        public string getContactID(DataRow Row)
        {
            string Lastname;
            string Firstname;
            string Email;
            try
            {
                Lastname = this.GetFieldValue("contact", "lastname", Row);
            }
            catch (Exception)
            {
                Lastname = "";
            }
            try
            {
                Firstname = this.GetFieldValue("contact", "firstname", Row);
            }
            catch (Exception)
            {
                Firstname = "";
            }
            try
            {
                Email = this.GetFieldValue("contact", "email", Row);
            }
            catch (Exception)
            {
                Email = "";
            }
            // Arguments go in the order last name, first name, email, which is the same order the
            // string overload of getContactID takes.
            return this.proxy.bravalin_retrieve_contact_id(Lastname, Firstname, Email).ToString();
        }

        public string getContactID(string Name, string FirstName, string Email)
        {
            return this.proxy.bravalin_retrieve_contact_id(Name, FirstName, Email).ToString();
        }

        public string getContactIDFromExternalID(string ForeignKey, string App)
        {
            return this.proxy.bravalin_retrieve_contact_id_by_externalid(ForeignKey, App).ToString();
        }

        public string getExternalID(string crmid, string tabid, string app)
        {
            return this.proxy.bravalin_retrieve_external_id(crmid, tabid, app);
        }

        /// <summary>
        /// Resolves Field to a column name through the table picked by Table ("company", "contact"
        /// or "learner", compared case-sensitively) and returns that cell as a string. A missing
        /// key, a missing column or a null Row all yield "", and a DBNull cell also yields ""
        /// because DBNull.ToString returns an empty string. A null Table throws, since Table.Equals
        /// runs outside any try.
        /// </summary>
        public string GetFieldValue(string Table, string Field, DataRow Row)
        {
            string FieldName = "";
            string FieldData = "";
            string token = "";
            // The three checks are separate ifs, not else-if, but at most one can match. A Table
            // that matches none leaves FieldName as "", which the column read below treats as an
            // unknown column.
            if (Table.Equals("company"))
            {
                try
                {
                    // A key absent from the Hashtable yields null, and calling ToString on null
                    // throws into the catch; a null table or a null Field also lands there.
                    FieldName = this.CompanyFieldTranslations[Field].ToString();
                }
                catch (Exception)
                {
                    // Substitutes a fixed column name. Unless Row really has a column by that
                    // name, the read below throws and the value becomes "".
                    FieldName = "XXX_YYY";
                }
            }
            if (Table.Equals("contact"))
            {
                try
                {
                    FieldName = this.ContactFieldTranslations[Field].ToString();
                }
                catch (Exception)
                {
                    FieldName = "XXX_YYY";
                }
            }
            if (Table.Equals("learner"))
            {
                try
                {
                    FieldName = this.LearnerFieldTranslations[Field].ToString();
                }
                catch (Exception)
                {
                    FieldName = "XXX_YYY";
                }
            }
            try
            {
                // DataRow's string indexer throws ArgumentException for a column name the table
                // lacks, including "", and the catch turns that into an empty value.
                FieldData = Row[FieldName].ToString();
            }
            catch (Exception)
            {
                FieldData = "";
            }
            return FieldData;
        }

        public string getLastSynchDate(string AppName)
        {
            return this.proxy.retrieve_synchdate(AppName);
        }

        public string getModifiedDate(string CRMID)
        {
            string ModifiedDate = this.proxy.bravalin_retrieve_modified_date(CRMID);
            return ModifiedDate;
        }

        public string getModifiedDateByExternalID(string ExternalID, string Table, string KeyField)
        {
            // Table and KeyField are passed to the service as given; nothing here checks them.
            string ModifiedDate = this.proxy.bravalin_retrieve_modified_date_from_externalid(ExternalID, Table, KeyField);
            return ModifiedDate;
        }

        /// <summary>
        /// Makes the same service call as getUpdatedContactIDs and returns the reply unchanged; no
        /// array is built here.
        /// </summary>
        public string getUpdatedContactArrayIDs(string LastSynchDate)
        {
            string rowids = "";
            rowids = this.proxy.bravalin_get_updated_contact_ids(LastSynchDate);
            return rowids;
        }

        public string getUpdatedContactIDs(string LastSynchDate)
        {
            string rowids = "";
            rowids = this.proxy.bravalin_get_updated_contact_ids(LastSynchDate);
            return rowids;
        }

        /// <summary>
        /// Passes app along with the date to a separate service method and returns its reply as is.
        /// </summary>
        public string getUpdatedContactIDWithExternals(string LastSynchDate, string app)
        {
            string rowids = "";
            rowids = this.proxy.bravalin_get_updated_contact_ids_with_external(LastSynchDate, app);
            return rowids;
        }

        /// <summary>
        /// Calls the same service method with the same arguments as
        /// insertCompanyOpportunityRelationship; in both, the parameter named ContactID is the
        /// first argument.
        /// </summary>
        public string insertCompanyVelbelioProjRelationship(string ContactID, string OppID, string Relationship)
        {
            return this.proxy.bravalin_insertcontactopportunityrelationship(ContactID, OppID, Relationship);
        }

        public string insertCompanyOpportunityRelationship(string ContactID, string OppID, string Relationship)
        {
            return this.proxy.bravalin_insertcontactopportunityrelationship(ContactID, OppID, Relationship);
        }

        /// <summary>
        /// Parses a "yyyy-MM-dd HH:mm:ss" string by splitting first on a space, then on '-' and
        /// ':'. Any failure returns the current local time instead of throwing. Failures include a
        /// null string, a missing time part, a non-numeric token, or a value out of range such as
        /// month 13.
        /// </summary>
        public DateTime ConvertBRAVALINDateToSQLDate(string DateString)
        {
            DateTime SQLDate;
            try
            {
                char[] delimiter = new char[] { ' ' };
                // Only tokens[0] and tokens[1] are used, so text after a second space is ignored.
                // Two spaces in a row leave tokens[1] empty, and parsing then fails into the
                // catch.
                string[] tokens = DateString.Split(delimiter);
                delimiter = new char[] { '-' };
                string[] dateTokens = tokens[0].Split(delimiter);
                int year = int.Parse(dateTokens[0]);
                int month = int.Parse(dateTokens[1]);
                int day = int.Parse(dateTokens[2]);
                delimiter = new char[] { ':' };
                // The time "10:05:30" gives hour 10, minute 5 and second 30. A time without
                // seconds makes timeTokens[2] throw, so the method falls back to now.
                string[] timeTokens = tokens[1].Split(delimiter);
                int hour = int.Parse(timeTokens[0]);
                int minute = int.Parse(timeTokens[1]);
                int seconds = int.Parse(timeTokens[2]);
                // Milliseconds are fixed at 0, and a DateTime built this way has
                // DateTimeKind.Unspecified.
                SQLDate = new DateTime(year, month, day, hour, minute, seconds, 0);
            }
            catch (Exception)
            {
                SQLDate = new DateTime();
                // The fallback is local DateTime.Now, so callers always receive a valid DateTime
                // even when the input could not be parsed.
                SQLDate = DateTime.Now;
            }
            return SQLDate;
        }

        public string MakeContactCompanyLink(string contactid, string companyid)
        {
            string Status = this.proxy.bravalin_make_contact_company_link(contactid, companyid);
            return Status;
        }

        public void MarkInvoiceDownloaded(string pInvoiceID)
        {
            DateTime SQLDate = new DateTime();
            SQLDate = DateTime.Now;
            // Sends the current local time. In .NET custom formats, '/' and ':' stand for the
            // current culture's date and time separators. Unlike setLastSynchDate, no '/' is
            // replaced here, so the string keeps whatever date separator the culture uses.
            this.proxy.MarkInvoiceDownloaded(pInvoiceID, SQLDate.ToString("yyyy/MM/dd HH:mm:ss"));
        }

        public string setExternalCompanyID(string crmid, string externalid, string app)
        {
            // Company external ids are always written with "6" as the third argument, and contact
            // and learner ids with "4". The same holds in the update methods below.
            return this.proxy.bravalin_set_external_id(crmid, externalid, "6", app);
        }

        public string setExternalContactID(string crmid, string externalid, string app)
        {
            return this.proxy.bravalin_set_external_id(crmid, externalid, "4", app);
        }

        /// <summary>
        /// Formats as "yyyy/MM/dd HH:mm:ss" and then swaps "/" for "-". The service therefore
        /// receives "yyyy-MM-dd HH:mm:ss", the same shape ConvertBRAVALINDateToSQLDate parses back.
        /// </summary>
        public string setLastSynchDate(DateTime Date, string Field)
        {
            // Because '/' in a custom format is the culture's date separator, the Replace below
            // produces '-' only when that separator is '/'.
            string DateString = Date.ToString("yyyy/MM/dd HH:mm:ss");
            return this.proxy.set_synchdate(DateString.Replace("/", "-"), Field);
        }

        public string setLastSynchDate(string DateString, string Field)
        {
            // Apart from turning every '/' into '-', the caller's string is passed on unchecked; a
            // null DateString throws here.
            return this.proxy.set_synchdate(DateString.Replace("/", "-"), Field);
        }

        public string authenticate_user(string username, string password)
        {
            // Passes the credentials through as given and returns the client's reply unchanged.
            return this.proxy.LoginToVtiger(username, password);
        }

        public string checkVelbelioOpportunity(string OppNumber)
        {
            return this.proxy.bravalin_retrieve_velbelio_opp_id(OppNumber);
        }

        /// <summary>
        /// Reformats the start and end dates and forwards every other argument to the service
        /// unchanged, in the same order.
        /// </summary>
        public string updateVelbelioOpportunity(string OppNumber, string OppName, string OppAddress1, string OppAddress2, string OppAddress3, string OppTown, string OppCounty, string OppPostcode, string OppValue, string OppStage, string OppPlans, string OppStart, string OppEnd, string OppPeriod, string OppStories, string OppFloorArea, string OppSiteArea, string OppUnits, string OppLatest, string OppDescription, string OppPlansText, string OppTender, string OppMaterials, string OppMore)
        {
            string FormattedStart;
            string FormattedEnd;
            string[] DateTokens;
            string DD;
            string MM;
            string YYYY;
            // An empty start is sent as "". A null start is not equal to "", so it reaches the
            // try, where Replace throws and the catch also yields "".
            if (OppStart == "")
            {
                FormattedStart = "";
            }
            else
            {
                try
                {
                    // Removes only the exact suffix " 00:00:00", then splits on '/', so
                    // "DD/MM/YYYY" becomes "YYYY-MM-DD". Any other text after the year stays in
                    // the third token, and fewer than three parts throws into the catch.
                    DateTokens = OppStart.Replace(" 00:00:00", "").Split(new char[] { '/' });
                    DD = DateTokens[0];
                    MM = DateTokens[1];
                    YYYY = DateTokens[2];
                    FormattedStart = YYYY + "-" + MM + "-" + DD;
                }
                catch (Exception)
                {
                    FormattedStart = "";
                }
            }
            // The end date follows the same rules as the start date: empty or unparseable gives
            // "", and otherwise DD/MM/YYYY is reordered into YYYY-MM-DD.
            if (OppEnd == "")
            {
                FormattedEnd = "";
            }
            else
            {
                try
                {
                    DateTokens = OppEnd.Replace(" 00:00:00", "").Split(new char[] { '/' });
                    DD = DateTokens[0];
                    MM = DateTokens[1];
                    YYYY = DateTokens[2];
                    FormattedEnd = YYYY + "-" + MM + "-" + DD;
                }
                catch (Exception)
                {
                    FormattedEnd = "";
                }
            }
            // FormattedStart and FormattedEnd take the places of OppStart and OppEnd; every other
            // argument keeps its position.
            return this.proxy.bravalin_create_velbeliopotential(OppNumber, OppName, OppAddress1, OppAddress2, OppAddress3, OppTown, OppCounty, OppPostcode, OppValue, OppStage, OppPlans, FormattedStart, FormattedEnd, OppPeriod, OppStories, OppFloorArea, OppSiteArea, OppUnits, OppLatest, OppDescription, OppPlansText, OppTender, OppMaterials, OppMore);
        }

        /// <summary>
        /// Reads every company field from CyRow through the company table, builds the billing and
        /// shipping address lines, creates or updates the account, and returns the id the service
        /// gives back. A null CompanyID is sent as "0".
        /// </summary>
        public string updateBRAVALINCompany(DataRow CyRow, string CompanyID, string App)
        {
            string AddressString;
            string HouseNum;
            string Street;
            string Address;
            string AddressString2;
            string HouseNum2;
            string Street2;
            string Address2;
            string CommaStreet;
            string CommaAddress;
            string CommaStreet2;
            string CommaAddress2;
            string AccountID = "";
            if (CompanyID == null)
            {
                CompanyID = "0";
            }
            AddressString = "";
            AddressString2 = "";
            HouseNum = this.GetFieldValue("company", "bill_building", CyRow).Trim();
            Street = this.GetFieldValue("company", "bill_street", CyRow).Trim();
            Address = this.GetFieldValue("company", "bill_address", CyRow).Trim();
            CommaStreet = "";
            CommaAddress = "";
            // A comma goes before a part only when that part is non-empty. Building "B", street
            // "S" and an empty address give "B, S". The building itself is never checked, so an
            // empty building with street "S" gives ", S".
            if (!Street.Equals(""))
            {
                CommaStreet = ", ";
            }
            if (!Address.Equals(""))
            {
                CommaAddress = ", ";
            }
            AddressString = HouseNum + CommaStreet + Street + CommaAddress + Address;
            HouseNum2 = this.GetFieldValue("company", "ship_building", CyRow).Trim();
            Street2 = this.GetFieldValue("company", "ship_street", CyRow).Trim();
            Address2 = this.GetFieldValue("company", "ship_address", CyRow).Trim();
            CommaStreet2 = "";
            CommaAddress2 = "";
            if (!Street2.Equals(""))
            {
                CommaStreet2 = ", ";
            }
            if (!Address2.Equals(""))
            {
                CommaAddress2 = ", ";
            }
            // The shipping line is joined by the same rule as the billing line.
            AddressString2 = HouseNum2 + CommaStreet2 + Street2 + CommaAddress2 + Address2;
            // GetFieldValue is called again for each argument, nothing is cached, and externalid
            // is read once more for the check and the call below.
            AccountID = this.proxy.bravalin_update_company(this.GetFieldValue("company", "user_name", CyRow), CompanyID, this.GetFieldValue("company", "accountname", CyRow), this.GetFieldValue("company", "phone", CyRow), this.GetFieldValue("company", "website", CyRow), this.GetFieldValue("company", "fax", CyRow), this.GetFieldValue("company", "tickersymbol", CyRow), this.GetFieldValue("company", "otherphone", CyRow), this.GetFieldValue("company", "email1", CyRow), this.GetFieldValue("company", "employees", CyRow), this.GetFieldValue("company", "email2", CyRow), this.GetFieldValue("company", "ownership", CyRow), this.GetFieldValue("company", "rating", CyRow), this.GetFieldValue("company", "industry", CyRow), this.GetFieldValue("company", "siccode", CyRow), this.GetFieldValue("company", "accounttype", CyRow), this.GetFieldValue("company", "annual_revenue", CyRow), AddressString, this.GetFieldValue("company", "bill_city", CyRow), this.GetFieldValue("company", "bill_state", CyRow), this.GetFieldValue("company", "bill_code", CyRow), this.GetFieldValue("company", "bill_country", CyRow), AddressString2, this.GetFieldValue("company", "ship_city", CyRow), this.GetFieldValue("company", "ship_state", CyRow), this.GetFieldValue("company", "ship_code", CyRow), this.GetFieldValue("company", "ship_country", CyRow), this.GetFieldValue("company", "description", CyRow), this.GetFieldValue("company", "externalid", CyRow));
            // The external id is written only when it is neither "" nor "0". This runs after the
            // update, so AccountID already holds the id the service returned.
            if ((!this.GetFieldValue("company", "externalid", CyRow).Equals("") && !this.GetFieldValue("company", "externalid", CyRow).Equals("0")))
            {
                this.proxy.bravalin_set_external_id(AccountID, this.GetFieldValue("company", "externalid", CyRow), "6", App);
            }
            return AccountID;
        }

        /// <summary>
        /// Takes values directly, with no translation table and no address joining; a null
        /// CompanyID becomes "0".
        /// </summary>
        public string updateBRAVALINCompany(string UserName, string CompanyID, string CompanyName, string Phone, string Website, string Fax, string TickerSymbol, string Phone2, string Email1, string Employees, string Email2, string Ownership, string Rating, string Industry, string Siccode, string AccountType, string AnnualRevenue, string BillAddress, string BillCity, string BillState, string BillPostcode, string BillCountry, string ShipAddress, string ShipCity, string ShipState, string ShipCode, string ShipCountry, string Description, string ExternalID, string App)
        {
            string AccountID = "";
            if (CompanyID == null)
            {
                CompanyID = "0";
            }
            AccountID = this.proxy.bravalin_update_company(UserName, CompanyID, CompanyName, Phone, Website, Fax, TickerSymbol, Phone2, Email1, Employees, Email2, Ownership, Rating, Industry, Siccode, AccountType, AnnualRevenue, BillAddress, BillCity, BillState, BillPostcode, BillCountry, ShipAddress, ShipCity, ShipState, ShipCode, ShipCountry, Description, ExternalID);
            // Only "" skips the external id call. A null ExternalID is not equal to "", so it
            // still triggers the call with code "6".
            if (ExternalID != "")
            {
                this.proxy.bravalin_set_external_id(AccountID, ExternalID, "6", App);
            }
            return AccountID;
        }

        /// <summary>
        /// Calls the same service method as updateBRAVALINContactNoCompany, with identical
        /// arguments. The first and last arguments are always "".
        /// </summary>
        public string updateBRAVALINContact(string ContactID, string App, string Salutation, string FirstName, string LastName, string Phone, string Mobile, string CompanyName, string CompanyEmail, string Homephone, string Otherphone, string Title, string Fax, string Department, string Birthday, string Email, string Assistant, string AssistantPhone, string Yahooid, string DoNotCall, string EmailOptout, string Assigned_User_Id, string MailAddress, string MailCity, string MailState, string MailZip, string MailCountry, string OtherAddress, string OtherCity, string OtherState, string OtherZip, string OtherCountry, string Description, string Login, string Password, string ExternalID, string ExternalCyID)
        {
            string NewContactID = "";
            // A null ContactID is sent to the service as "0".
            if (ContactID == null)
            {
                ContactID = "0";
            }
            NewContactID = this.proxy.bravalin_update_contact_no_company("", ContactID, Salutation, FirstName, LastName, Phone, Mobile, CompanyName, CompanyEmail, Homephone, Otherphone, Title, Fax, Department, Birthday, Email, Assistant, AssistantPhone, Yahooid, DoNotCall, EmailOptout, Assigned_User_Id, MailAddress, MailCity, MailState, MailZip, MailCountry, OtherCity, OtherAddress, OtherState, OtherZip, OtherCountry, Description, Login, Password, ExternalID, ExternalCyID, "");
            // Same rule as the company overload: only "" skips the call, so a null ExternalID
            // still sets an external id with code "4".
            if (ExternalID != "")
            {
                this.proxy.bravalin_set_external_id(NewContactID, ExternalID, "4", App);
            }
            return NewContactID;
        }

        /// <summary>
        /// Reads contact fields from Row through the contact table, joins the mailing and other
        /// address lines, and sends the update through the same service method as the no-company
        /// variants. It returns the contact id the service gives back, and a null ContactID becomes
        /// "0".
        /// </summary>
        public string updateBRAVALINContact(DataRow Row, string ContactID, string App)
        {
            string NewContactID = "";
            if (ContactID == null)
            {
                ContactID = "0";
            }
            string AddressString = "";
            string AddressString2 = "";
            string CommaAddressStreet = "";
            string CommaAddress = "";
            string CommaAddress2Street = "";
            string CommaAddress2 = "";
            // Address parts are joined by the same rule as in updateBRAVALINCompany: a comma
            // precedes the street or the address only when that part is non-empty.
            string HouseNum = this.GetFieldValue("contact", "mailingbuilding", Row).Trim();
            string Street = this.GetFieldValue("contact", "mailingstreet", Row).Trim();
            string Address = this.GetFieldValue("contact", "mailingaddress", Row).Trim();
            if (!Street.Equals(""))
            {
                CommaAddressStreet = ", ";
            }
            if (!Address.Equals(""))
            {
                CommaAddress = ", ";
            }
            AddressString = HouseNum + CommaAddressStreet + Street + CommaAddress + Address;
            string HouseNum2 = this.GetFieldValue("contact", "otherbuilding", Row).Trim();
            string Street2 = this.GetFieldValue("contact", "otherstreet", Row).Trim();
            string Address2 = this.GetFieldValue("contact", "otheraddress", Row).Trim();
            if (!Street2.Equals(""))
            {
                CommaAddress2Street = ", ";
            }
            if (!Address2.Equals(""))
            {
                CommaAddress2 = ", ";
            }
            AddressString2 = HouseNum2 + CommaAddress2Street + Street2 + CommaAddress2 + Address2;
            NewContactID = this.proxy.bravalin_update_contact_no_company("", ContactID, this.GetFieldValue("contact", "salutationtype", Row), this.GetFieldValue("contact", "firstname", Row), this.GetFieldValue("contact", "lastname", Row), this.GetFieldValue("contact", "phone", Row), this.GetFieldValue("contact", "mobile", Row), this.GetFieldValue("contact", "companyname", Row), this.GetFieldValue("contact", "companyemail", Row), this.GetFieldValue("contact", "homephone", Row), this.GetFieldValue("contact", "otherphone", Row), this.GetFieldValue("contact", "title", Row), this.GetFieldValue("contact", "fax", Row), this.GetFieldValue("contact", "department", Row), this.GetFieldValue("contact", "birthday", Row), this.GetFieldValue("contact", "email", Row), this.GetFieldValue("contact", "assistant", Row), this.GetFieldValue("contact", "assistantphone", Row), this.GetFieldValue("contact", "yahooid", Row), this.GetFieldValue("contact", "donotcall", Row), this.GetFieldValue("contact", "emailoptout", Row), this.GetFieldValue("contact", "assigned_user_id", Row), AddressString, this.GetFieldValue("contact", "mailingcity", Row), this.GetFieldValue("contact", "mailingstate", Row), this.GetFieldValue("contact", "mailingzip", Row), this.GetFieldValue("contact", "mailingcountry", Row), this.GetFieldValue("contact", "othercity", Row), AddressString2, this.GetFieldValue("contact", "otherstate", Row), this.GetFieldValue("contact", "otherzip", Row), this.GetFieldValue("contact", "othercountry", Row), this.GetFieldValue("contact", "description", Row), this.GetFieldValue("contact", "login", Row), this.GetFieldValue("contact", "password", Row), this.GetFieldValue("contact", "externalid", Row), this.GetFieldValue("contact", "externalcyid", Row), "");
            // Runs unconditionally, so even an empty externalid read from Row is sent with the
            // returned contact id.
            this.proxy.bravalin_set_external_id(NewContactID, this.GetFieldValue("contact", "externalid", Row), "4", App);
            return NewContactID;
        }

        /// <summary>
        /// Same body as the string overload of updateBRAVALINContact. A null ContactID becomes "0",
        /// and the external id is set only when ExternalID is not "".
        /// </summary>
        public string updateBRAVALINContactNoCompany(string ContactID, string App, string Salutation, string FirstName, string LastName, string Phone, string Mobile, string CompanyName, string CompanyEmail, string Homephone, string Otherphone, string Title, string Fax, string Department, string Birthday, string Email, string Assistant, string AssistantPhone, string Yahooid, string DoNotCall, string EmailOptout, string Assigned_User_Id, string MailAddress, string MailCity, string MailState, string MailZip, string MailCountry, string OtherAddress, string OtherCity, string OtherState, string OtherZip, string OtherCountry, string Description, string Login, string Password, string ExternalID, string ExternalCyID)
        {
            string NewContactID = "";
            if (ContactID == null)
            {
                ContactID = "0";
            }
            NewContactID = this.proxy.bravalin_update_contact_no_company("", ContactID, Salutation, FirstName, LastName, Phone, Mobile, CompanyName, CompanyEmail, Homephone, Otherphone, Title, Fax, Department, Birthday, Email, Assistant, AssistantPhone, Yahooid, DoNotCall, EmailOptout, Assigned_User_Id, MailAddress, MailCity, MailState, MailZip, MailCountry, OtherCity, OtherAddress, OtherState, OtherZip, OtherCountry, Description, Login, Password, ExternalID, ExternalCyID, "");
            if (ExternalID != "")
            {
                this.proxy.bravalin_set_external_id(NewContactID, ExternalID, "4", App);
            }
            return NewContactID;
        }

        /// <summary>
        /// Matches the DataRow overload of updateBRAVALINContact, including the unconditional link
        /// call. The link result is stored but never read.
        /// </summary>
        public string updateBRAVALINContactNoCompany(DataRow Row, string ContactID, string App)
        {
            string NewContactID = "";
            if (ContactID == null)
            {
                ContactID = "0";
            }
            string AddressString = "";
            string AddressString2 = "";
            string CommaAddressStreet = "";
            string CommaAddress = "";
            string CommaAddress2Street = "";
            string CommaAddress2 = "";
            string HouseNum = this.GetFieldValue("contact", "mailingbuilding", Row).Trim();
            string Street = this.GetFieldValue("contact", "mailingstreet", Row).Trim();
            string Address = this.GetFieldValue("contact", "mailingaddress", Row).Trim();
            if (!Street.Equals(""))
            {
                CommaAddressStreet = ", ";
            }
            if (!Address.Equals(""))
            {
                CommaAddress = ", ";
            }
            AddressString = HouseNum + CommaAddressStreet + Street + CommaAddress + Address;
            string HouseNum2 = this.GetFieldValue("contact", "otherbuilding", Row).Trim();
            string Street2 = this.GetFieldValue("contact", "otherstreet", Row).Trim();
            string Address2 = this.GetFieldValue("contact", "otheraddress", Row).Trim();
            if (!Street2.Equals(""))
            {
                CommaAddress2Street = ", ";
            }
            if (!Address2.Equals(""))
            {
                CommaAddress2 = ", ";
            }
            AddressString2 = HouseNum2 + CommaAddress2Street + Street2 + CommaAddress2 + Address2;
            NewContactID = this.proxy.bravalin_update_contact_no_company("", ContactID, this.GetFieldValue("contact", "salutationtype", Row), this.GetFieldValue("contact", "firstname", Row), this.GetFieldValue("contact", "lastname", Row), this.GetFieldValue("contact", "phone", Row), this.GetFieldValue("contact", "mobile", Row), this.GetFieldValue("contact", "companyname", Row), this.GetFieldValue("contact", "companyemail", Row), this.GetFieldValue("contact", "homephone", Row), this.GetFieldValue("contact", "otherphone", Row), this.GetFieldValue("contact", "title", Row), this.GetFieldValue("contact", "fax", Row), this.GetFieldValue("contact", "department", Row), this.GetFieldValue("contact", "birthday", Row), this.GetFieldValue("contact", "email", Row), this.GetFieldValue("contact", "assistant", Row), this.GetFieldValue("contact", "assistantphone", Row), this.GetFieldValue("contact", "yahooid", Row), this.GetFieldValue("contact", "donotcall", Row), this.GetFieldValue("contact", "emailoptout", Row), this.GetFieldValue("contact", "assigned_user_id", Row), AddressString, this.GetFieldValue("contact", "mailingcity", Row), this.GetFieldValue("contact", "mailingstate", Row), this.GetFieldValue("contact", "mailingzip", Row), this.GetFieldValue("contact", "mailingcountry", Row), this.GetFieldValue("contact", "othercity", Row), AddressString2, this.GetFieldValue("contact", "otherstate", Row), this.GetFieldValue("contact", "otherzip", Row), this.GetFieldValue("contact", "othercountry", Row), this.GetFieldValue("contact", "description", Row), this.GetFieldValue("contact", "login", Row), this.GetFieldValue("contact", "password", Row), this.GetFieldValue("contact", "externalid", Row), this.GetFieldValue("contact", "externalcyid", Row), "");
            string externalid = this.proxy.bravalin_set_external_id(NewContactID, this.GetFieldValue("contact", "externalid", Row), "4", App);
            return NewContactID;
        }

        /// <summary>
        /// Sends a learner row to the same contact service method as the other overloads. Address
        /// parts are read through the contact table, and every other field through the learner
        /// table. The final argument is "Learner" instead of "", and a null ContactID becomes "0".
        /// </summary>
        public string updateBRAVALINLearner(DataRow Row, string ContactID, string App)
        {
            string NewContactID = "";
            if (ContactID == null)
            {
                ContactID = "0";
            }
            string AddressString = "";
            string AddressString2 = "";
            string CommaAddressStreet = "";
            string CommaAddress = "";
            string CommaAddress2Street = "";
            string CommaAddress2 = "";
            // These six address reads use table "contact", so their column names come from
            // ContactFieldTranslations, while the rest of the row goes through
            // LearnerFieldTranslations.
            string HouseNum = this.GetFieldValue("contact", "mailingbuilding", Row).Trim();
            string Street = this.GetFieldValue("contact", "mailingstreet", Row).Trim();
            string Address = this.GetFieldValue("contact", "mailingaddress", Row).Trim();
            if (!Street.Equals(""))
            {
                CommaAddressStreet = ", ";
            }
            if (!Address.Equals(""))
            {
                CommaAddress = ", ";
            }
            AddressString = HouseNum + CommaAddressStreet + Street + CommaAddress + Address;
            string HouseNum2 = this.GetFieldValue("contact", "otherbuilding", Row).Trim();
            string Street2 = this.GetFieldValue("contact", "otherstreet", Row).Trim();
            string Address2 = this.GetFieldValue("contact", "otheraddress", Row).Trim();
            if (!Street2.Equals(""))
            {
                CommaAddress2Street = ", ";
            }
            if (!Address2.Equals(""))
            {
                CommaAddress2 = ", ";
            }
            AddressString2 = HouseNum2 + CommaAddress2Street + Street2 + CommaAddress2 + Address2;
            // Differs from the contact overloads only in the table name used for the non-address
            // lookups and in passing "Learner" as the last argument.
            NewContactID = this.proxy.bravalin_update_contact_no_company("", ContactID, this.GetFieldValue("learner", "salutationtype", Row), this.GetFieldValue("learner", "firstname", Row), this.GetFieldValue("learner", "lastname", Row), this.GetFieldValue("learner", "phone", Row), this.GetFieldValue("learner", "mobile", Row), this.GetFieldValue("learner", "companyname", Row), this.GetFieldValue("learner", "companyemail", Row), this.GetFieldValue("learner", "homephone", Row), this.GetFieldValue("learner", "otherphone", Row), this.GetFieldValue("learner", "title", Row), this.GetFieldValue("learner", "fax", Row), this.GetFieldValue("learner", "department", Row), this.GetFieldValue("learner", "birthday", Row), this.GetFieldValue("learner", "email", Row), this.GetFieldValue("learner", "assistant", Row), this.GetFieldValue("learner", "assistantphone", Row), this.GetFieldValue("learner", "yahooid", Row), this.GetFieldValue("learner", "donotcall", Row), this.GetFieldValue("learner", "emailoptout", Row), this.GetFieldValue("learner", "assigned_user_id", Row), AddressString, this.GetFieldValue("learner", "mailingcity", Row), this.GetFieldValue("learner", "mailingstate", Row), this.GetFieldValue("learner", "mailingzip", Row), this.GetFieldValue("learner", "mailingcountry", Row), this.GetFieldValue("learner", "othercity", Row), AddressString2, this.GetFieldValue("learner", "otherstate", Row), this.GetFieldValue("learner", "otherzip", Row), this.GetFieldValue("learner", "othercountry", Row), this.GetFieldValue("learner", "description", Row), this.GetFieldValue("learner", "login", Row), this.GetFieldValue("learner", "password", Row), this.GetFieldValue("learner", "externalid", Row), this.GetFieldValue("learner", "externalcyid", Row), "Learner");
            // Sets the external id unconditionally, with the value read through the learner table
            // and the same "4" code as contacts; the method returns the contact id, not this
            // result.
            string ExternalID = this.proxy.bravalin_set_external_id(NewContactID, this.GetFieldValue("learner", "externalid", Row), "4", App);
            return NewContactID;
        }
    }
}
