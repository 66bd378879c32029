/*
 * Integration tests that drive the GarsaVik client against a SOAP service at the fixed Url. Each
 * test writes contacts, companies, learners, links or opportunities through the update methods,
 * then reads them back through the lookups and the detail strings. Detail strings are
 * "field:value^" pairs, which BRAVALIN_Entity parses so single fields can be compared. Input rows
 * are built with Row, using the column names that the translation maps given to GarsaVik expect.
 * The Unique suffix keeps names, emails and external ids from matching rows left by other tests or
 * runs.
 */
using System;
using System.Collections;
using System.Data;
using Xunit;

namespace GarsaVik.Tests
{
	// Runs against the CRM SOAP stand-in that .ci/start/30-crmsoap.sh starts on 127.0.0.1:8093.
	public class CrmSoapTests
	{
		const string Url = "http://127.0.0.1:8093/cynobex_pm/contactserialize.php";
		const string App = "RalteRel";
		readonly string Unique = Guid.NewGuid().ToString("N").Substring(0, 10);
		/// <summary>
		/// A new client is built for each test, because xUnit constructs the class anew for each
		/// one.
		/// </summary>
		readonly GarsaVik Crm;

		public CrmSoapTests()
		{
			// The maps a connector keeps for its own rows are the ones GarsaVik translates with.
			RalteRel_Connector connector = new RalteRel_Connector();
			Hashtable learner = new Hashtable();
			learner["firstname"] = "firstname";
			learner["lastname"] = "surname";
			learner["externalid"] = "learner_id";
			// The learner map is keyed by CRM field name, with the source column as value;
			// "lastname" reads the row's "surname".
			Crm = new GarsaVik(connector.ContactFieldTranslations, connector.CompanyFieldTranslations, learner, Url);
		}

		/// <summary>
		/// Arguments alternate column name and value; Row("surname", "Lee") gives a row whose
		/// surname column holds "Lee". The row is never added to its table, but it still carries
		/// the table's columns.
		/// </summary>
		static DataRow Row(params string[] columnsAndValues)
		{
			DataTable table = new DataTable();
			for (int i = 0; i < columnsAndValues.Length; i += 2)
				table.Columns.Add(columnsAndValues[i]);
			DataRow row = table.NewRow();
			for (int i = 0; i < columnsAndValues.Length; i += 2)
				row[columnsAndValues[i]] = columnsAndValues[i + 1];
			return row;
		}

		DataRow ContactRow()
		{
			// The street is empty on purpose; AddsUpdatesAndFindsContact checks that it adds no
			// comma to the combined line.
			return Row("surname", "Lee" + Unique, "firstname", "Ann", "email1", Unique + "@example.org", "building", "Flat 2",
				"street", "", "district", "Leeds Rd", "city", "Leeds", "idcontact", "C" + Unique);
		}

		DataRow CompanyRow(string externalId)
		{
			// phone2 comes back as the CRM's otherphone, and building plus street come back as
			// bill_street.
			return Row("name", "Acme" + Unique, "phone1", "0100", "phone2", "0200", "email1", "info" + Unique + "@example.org",
				"building", "12", "street", "High St", "otheraddress", "", "postcode", "LS1 " + Unique, "idcompany", externalId);
		}

		[Fact]
		public void LogsIn()
		{
			// Results are the strings "1" and "0".
			Assert.Equal("1", Crm.authenticate_user("admin", "admin"));
			Assert.Equal("0", Crm.authenticate_user("admin", "wrong"));
		}

		[Fact]
		public void AddsUpdatesAndFindsContact()
		{
			DataRow row = ContactRow();
			// A null id makes the call create a record; it returns the new id, never "0" on
			// success.
			string id = Crm.updateBRAVALINContact(row, null, App);
			Assert.NotEqual("0", id);
			Assert.Equal(id, Crm.getContactID(row));
			Assert.Equal(id, Crm.getContactIDFromExternalID("C" + Unique, App));
			Assert.Equal(id, Crm.getContactFromEmail("admin", Unique + "@example.org"));
			Assert.Equal("C" + Unique, Crm.getExternalID(id, "4", App));
			// Building, street and address make one line; the empty street adds no comma.
			BRAVALIN_Entity contact = new BRAVALIN_Entity("contact", Crm.getContactDetails(id));
			Assert.Equal("Flat 2, Leeds Rd", contact.GetEntityFieldValue("mailingstreet"));
			Assert.Equal("Lee" + Unique, contact.GetEntityFieldValue("lastname"));

			row["firstname"] = "Anne";
			Assert.Equal(id, Crm.updateBRAVALINContactNoCompany(row, id, App));
			Assert.Contains("firstname:Anne^", Crm.getContactDetailsWithExternal(id, App));
			// An unknown email throws IndexOutOfRangeException instead of returning "0".
			Assert.Throws<IndexOutOfRangeException>(() => Crm.getContactFromEmail("admin", "nobody" + Unique + "@example.org"));
		}

		[Fact]
		public void AddsContactFromStrings()
		{
			// Positional overload with a null row; the values that come back as otherstreet and
			// othercity show which positions feed the other address.
			string id = Crm.updateBRAVALINContact(null, App, "Mr", "Tom", "Other" + Unique, "", "", "", "", "", "", "", "", "", "", "tom" + Unique + "@example.org", "", "", "", "", "", "",
				"1 Main St", "Leeds", "", "LS1", "UK", "5 Park Rd", "York", "", "", "", "", "", "", "S" + Unique, "");
			Assert.Equal(id, Crm.getContactID("Other" + Unique, "Tom", "tom" + Unique + "@example.org"));
			Assert.Equal(id, Crm.getContactIDFromExternalID("S" + Unique, App));
			string details = Crm.getContactDetails(id);
			Assert.Contains("^otherstreet:5 Park Rd^", details);
			Assert.Contains("^othercity:York^", details);
		}

		[Fact]
		public void ListsChangedContactsAndModifiedDates()
		{
			// One minute before the insert, so the new contact counts as updated since then.
			string since = DateTime.Now.AddMinutes(-1).ToString("yyyy-MM-dd HH:mm:ss");
			string id = Crm.updateBRAVALINContact(ContactRow(), null, App);
			// The list is '^'-terminated ids; the next call pairs each id with its external id as
			// "id:external^".
			Assert.Contains(id + "^", Crm.getUpdatedContactIDs(since));
			Assert.Contains(id + ":C" + Unique + "^", Crm.getUpdatedContactIDWithExternals(since, App));
			// A since-value in the future must leave the new contact out.
			Assert.DoesNotContain(id + "^", Crm.getUpdatedContactArrayIDs(DateTime.Now.AddMinutes(1).ToString("yyyy-MM-dd HH:mm:ss")));

			string modified = Crm.getModifiedDate(id);
			// The CRM's date text must parse to within a minute of now.
			Assert.InRange(Crm.ConvertBRAVALINDateToSQLDate(modified), DateTime.Now.AddMinutes(-1), DateTime.Now.AddMinutes(1));
			// This lookup names the table "contacts" and the column "externalid".
			Assert.Equal(modified, Crm.getModifiedDateByExternalID("C" + Unique, "contacts", "externalid"));
		}

		[Fact]
		public void AddsLearner()
		{
			DataRow row = Row("surname", "Pupil" + Unique, "firstname", "Sam", "building", "3", "street", "Mill Lane", "learner_id", "L" + Unique);
			string id = Crm.updateBRAVALINLearner(row, null, App);
			Assert.Equal(id, Crm.getContactIDFromExternalID("L" + Unique, App));
			BRAVALIN_Entity learner = new BRAVALIN_Entity("contact", Crm.getContactDetails(id));
			// A record written through updateBRAVALINLearner is stored as a contact of type
			// "Learner".
			Assert.Equal("Learner", learner.GetEntityFieldValue("contacttype"));
			Assert.Equal("Pupil" + Unique, learner.GetEntityFieldValue("lastname"));
			Assert.Equal("3, Mill Lane", learner.GetEntityFieldValue("mailingstreet"));
		}

		[Fact]
		public void AddsAndFindsCompany()
		{
			string id = Crm.updateBRAVALINCompany(CompanyRow("Y" + Unique), null, App);
			Assert.Equal(id, Crm.getCompanyID("Acme" + Unique, "info" + Unique + "@example.org"));
			Assert.Equal(id, Crm.getCompanyIDByPostcode("Acme" + Unique, "LS1 " + Unique));
			Assert.Equal(id, Crm.getCompanyIDFromExternalID("Y" + Unique, App));
			BRAVALIN_Entity company = new BRAVALIN_Entity("company", Crm.getCompanyDetails(id));
			Assert.Equal("12, High St", company.GetEntityFieldValue("bill_street"));
			Assert.Equal("0200", company.GetEntityFieldValue("otherphone"));
			// Passing an existing id updates that record and returns the same id.
			Assert.Equal(id, Crm.updateBRAVALINCompany(CompanyRow("Y" + Unique), id, App));
		}

		[Fact]
		public void CompanyRowWithoutExternalIdIsNotLinked()
		{
			Crm.updateBRAVALINCompany(CompanyRow("0"), null, App);
			// An external id of "0" is treated as no link, so the lookup gives "0".
			Assert.Equal("0", Crm.getCompanyIDFromExternalID("0", App));
		}

		[Fact]
		public void LinksContactToCompany()
		{
			string contact = Crm.updateBRAVALINContact(ContactRow(), null, App);
			string company = Crm.updateBRAVALINCompany(CompanyRow("Y" + Unique), null, App);
			Assert.Equal("1", Crm.MakeContactCompanyLink(contact, company));
			Assert.Contains("companyname:Acme" + Unique + "^", Crm.getContactDetails(contact));
			// Linking to a company that does not exist gives "0".
			Assert.Equal("0", Crm.MakeContactCompanyLink(contact, "999999"));
		}

		[Fact]
		public void ReadsAndSetsSynchDate()
		{
			// An unknown key yields the all-zero since-value, which the connectors accept as
			// "everything".
			Assert.Equal("0000/00/00 00:00:00", Crm.getLastSynchDate(Unique));
			Crm.setLastSynchDate(new DateTime(2024, 5, 6, 7, 8, 9), Unique);
			// A DateTime is stored and read back in dash form.
			Assert.Equal("2024-05-06 07:08:09", Crm.getLastSynchDate(Unique));
			Crm.setLastSynchDate("2024/05/07 10:00:00", Unique);
			// A slash-formatted string is read back in dash form too.
			Assert.Equal("2024-05-07 10:00:00", Crm.getLastSynchDate(Unique));
		}

		[Fact]
		public void CreatesChecksAndRelatesOpportunity()
		{
			Assert.Equal("0", Crm.checkVelbelioOpportunity("P" + Unique));
			// The stand-in refuses a start or end date that is not year-month-day.
			string opp = Crm.updateVelbelioOpportunity("P" + Unique, "Depot", "", "", "", "Leeds", "", "LS1", "1000", "Plans", "", "05/03/2021 00:00:00", "5/3", "", "", "", "", "", "", "", "", "", "", "");
			Assert.Equal(opp, Crm.checkVelbelioOpportunity("P" + Unique));
			string contact = Crm.updateBRAVALINContact(ContactRow(), null, App);
			// A successful relationship insert gives an id other than "0"; an unknown company
			// gives "0".
			Assert.NotEqual("0", Crm.insertCompanyOpportunityRelationship(contact, opp, "Architect"));
			Assert.Equal("0", Crm.insertCompanyVelbelioProjRelationship("999999", opp, "Architect"));
		}

		[Fact]
		public void MarksInvoiceDownloaded()
		{
			// Passes when the call raises no exception.
			Crm.MarkInvoiceDownloaded("INV" + Unique);
		}

		[Fact]
		public void FieldValueFallsBackToEmpty()
		{
			DataRow row = Row("surname", "Lee");
			Assert.Equal("Lee", Crm.GetFieldValue("contact", "lastname", row));
			// An unknown field name gives an empty string rather than an error.
			Assert.Equal("", Crm.GetFieldValue("contact", "nosuchfield", row));
			// The entity kind is case-sensitive: "Contact" has no map.
			Assert.Equal("", Crm.GetFieldValue("Contact", "lastname", row));
			// A client built from a Url alone has no maps, so every field reads as empty.
			Assert.Equal("", new GarsaVik(Url).GetFieldValue("contact", "lastname", row));
		}

		[Fact]
		public void ConvertsCrmDates()
		{
			Assert.Equal(new DateTime(2021, 3, 5, 14, 7, 9), Crm.ConvertBRAVALINDateToSQLDate("2021-03-05 14:07:09"));
			// A slash date gives a value within a minute of now, as this assertion expects.
			Assert.InRange(Crm.ConvertBRAVALINDateToSQLDate("05/03/2021"), DateTime.Now.AddMinutes(-1), DateTime.Now.AddMinutes(1));
		}
	}
}
