/*
 * Integration tests that seed a local MariaDB directly and then read the rows back through
 * RalteRel_Connector and YETI_Connector, which query over ODBC. Insert writes the seed rows
 * through MySqlClient and returns each new key, so a test can compare a connector's answer against
 * a key it knows. Every seeded name and email carries the per-instance Unique suffix, so rows left
 * by earlier runs or other tests never match a lookup. Past and Future sit a day either side of
 * now and test whether modified-since queries include or exclude the fresh rows. The write tests
 * expect LicenseException and then check that nothing was stored.
 */
using System;
using System.ComponentModel;
using System.Data;
using MySql.Data.MySqlClient;
using Xunit;

namespace GarsaVik.Odbc.Tests
{
	// The connectors read over ODBC with the SQL of 006_GarsaVik/GarsaVik.config: the ELink server's
	// tables (database elink) and YETI's own (database yeti, 006_GarsaVik/yeti.sql).
	public class OdbcConnectorTests
	{
		/// <summary>
		/// ODBC connection string for the yeti database, passed to YETI_Connector;
		/// RalteRel_Connector is built here without one.
		/// </summary>
		const string Yeti = "Driver={MariaDB Unicode};Server=127.0.0.1;Port=3306;Database=yeti;User=obrovik;Password=obrovik;";
		/// <summary>
		/// xUnit makes a new instance for each test, so each test gets its own suffix: the first
		/// ten hex characters of a Guid in "N" form.
		/// </summary>
		readonly string Unique = Guid.NewGuid().ToString("N").Substring(0, 10);
		/// <summary>
		/// Static, so it is computed once when the class is first used; a row inserted during the
		/// run is newer than this value.
		/// </summary>
		static readonly string Past = DateTime.Now.AddDays(-1).ToString("yyyy-MM-dd HH:mm:ss");
		/// <summary>
		/// A row inserted during the run is older than this value, so a query since Future must
		/// leave it out.
		/// </summary>
		static readonly string Future = DateTime.Now.AddDays(1).ToString("yyyy-MM-dd HH:mm:ss");

		// Runs one statement with @a, @b, ... as parameters and returns the new row's key.
		static string Insert(string sql, params object[] values)
		{
			// No default database is named, so each statement must name its own, as elink.cont and
			// yeti.organisations do.
			using (MySqlConnection connection = new MySqlConnection("Server=127.0.0.1;Port=3306;Uid=obrovik;Pwd=obrovik;SslMode=None"))
			{
				connection.Open();
				MySqlCommand command = new MySqlCommand(sql, connection);
				// Parameters are named by position: the first value is @a, the second @b, the
				// third @c.
				for (int i = 0; i < values.Length; i++)
					command.Parameters.AddWithValue("@" + (char) ('a' + i), values[i]);
				command.ExecuteNonQuery();
				// LastInsertedId is the auto-increment key of the row just inserted; callers
				// ignore it for cont_cy link rows.
				return command.LastInsertedId.ToString();
			}
		}

		string Contact(string name)
		{
			// For "Lee" this stores last name "Lee"+Unique, first name Ann and email
			// "Lee"+Unique+"@example.org", which the FindExternalContact assertions search for.
			return Insert("insert into elink.cont (name, firstname, email1) values (@a, 'Ann', @b)", name + Unique, name + Unique + "@example.org");
		}

		string Company(string name)
		{
			// For "Acme" the email becomes "infoAcme"+Unique+"@example.org", which
			// YetiFindsInTheElinkTables looks up.
			return Insert("insert into elink.cy (name, email1) values (@a, @b)", name + Unique, "info" + name + Unique + "@example.org");
		}

		[Fact]
		public void RalteRelListsChangedContactsWithTheirCompany()
		{
			string contact = Contact("Lee");
			string company = Company("Acme");
			Insert("insert into elink.cont_cy (idcontact, idcompany, kind) values (@a, @b, '0')", contact, company);
			RalteRel_Connector ralterel = new RalteRel_Connector();
			// With the all-zero since-value the new contact must be listed; if it were missing,
			// Array.Find would return null and the assertions below would fail.
			DataRow row = Array.Find(ralterel.getUpdatedContacts("0000/00/00 00:00:00").Select(), r => ralterel.GetContactIDFromRow(r) == contact);
			Assert.Equal(company, ralterel.GetRelatedCyIDFromRow(row));
			Assert.Equal("Acme" + Unique, ralterel.GetCompanyNameFromRow(row));
			Assert.Equal("infoAcme" + Unique + "@example.org", ralterel.GetCompanyEmailFromRow(row));
			Assert.InRange(ralterel.GetContactModDateFromRow(row), DateTime.Now.AddMinutes(-5), DateTime.Now.AddMinutes(5));
			// The per-id lookup must agree with the date carried in the joined row.
			Assert.Equal(ralterel.GetContactModDateFromRow(row), ralterel.GetModifiedDate("contact", contact));
			Assert.Equal(ralterel.GetCompanyModDateFromRow(row), ralterel.GetModifiedDate("company", company));
			// An id with no row gives the year-1900 default rather than an exception.
			Assert.Equal(new DateTime(1900, 1, 1), ralterel.GetModifiedDate("contact", "999999999"));
			// The test resets the connector before querying again with other since-values, so the
			// next three results come from those values.
			ralterel.ResetDataSets();
			Assert.Empty(ralterel.getUpdatedContacts(Future).Select("idcontact = " + contact));
			Assert.Single(ralterel.getUpdatedContacts(Past).Select("idcontact = " + contact));
			Assert.Single(ralterel.getRelatedUpdatedCompanies(Past, company).Select("idcompany = " + company));
		}

		[Fact]
		public void RalteRelFindsContactsCompaniesAndLinks()
		{
			string first = Contact("Lee");
			string second = Contact("O'Hara");
			string company = Company("Acme");
			Insert("insert into elink.cont_cy (idcontact, idcompany, kind) values (@a, @b, '0')", first, company);
			RalteRel_Connector ralterel = new RalteRel_Connector();
			Assert.Equal(first, ralterel.FindExternalContact("Lee" + Unique, "Ann", ""));
			// Email alone, with empty names, is enough; the apostrophe in O'Hara exercises quoting
			// in the lookup.
			Assert.Equal(second, ralterel.FindExternalContact("", "", "O'Hara" + Unique + "@example.org"));
			// All-empty criteria give "0", not the first contact.
			Assert.Equal("0", ralterel.FindExternalContact("", "", ""));
			Assert.Equal(company, ralterel.FindExternalCompany("Acme" + Unique, ""));
			Assert.Equal("0", ralterel.FindExternalCompany("Nobody" + Unique, ""));
			// The link check answers with the strings "1" and "0", not a bool.
			Assert.Equal("1", ralterel.isContactCompanyLink(first, company));
			Assert.Equal("0", ralterel.isContactCompanyLink(second, company));
		}

		[Fact]
		public void WritesThroughTheProviderStopAtItsLicenceCheck()
		{
			RalteRel_Connector ralterel = new RalteRel_Connector();
			// The entity is built from "name:value^" pairs.
			BRAVALIN_Entity contact = new BRAVALIN_Entity("contact", "lastname:Refused" + Unique + "^firstname:Ann^");
			string company = Company("Acme");
			Assert.Throws<LicenseException>(() => ralterel.CreateContact(contact));
			Assert.Throws<LicenseException>(() => ralterel.UpdateContact(Contact("Lee"), contact));
			Assert.Throws<LicenseException>(() => ralterel.CreateCompany(contact));
			Assert.Throws<LicenseException>(() => ralterel.UpdateCompany(company, contact));
			Assert.Throws<LicenseException>(() => ralterel.AddContactCompanyLink(Contact("Lee"), company));
			// YETI_Connector's link write reaches the same check.
			Assert.Throws<LicenseException>(() => new YETI_Connector(Yeti).AddContactCompanyLink(Contact("Lee"), company));
			// The refused create left no row, so the contact cannot be found.
			Assert.Equal("0", ralterel.FindExternalContact("Refused" + Unique, "Ann", ""));
		}

		[Fact]
		public void YetiReadsContactsOrganisationsAndLearners()
		{
			string organisation = Insert("insert into yeti.organisations (name, phone_1) values (@a, '0100')", "Acme" + Unique);
			string contact = Insert("insert into yeti.contacts (org_id, surname) values (@a, @b)", organisation, "Lee" + Unique);
			string learner = Insert("insert into yeti.learners (surname) values (@a)", "Pupil" + Unique);
			YETI_Connector yeti = new YETI_Connector(Yeti);
			// The trailing "0" argument is passed as the tests pass it.
			Assert.Contains(yeti.getUpdatedContacts("0000/00/00 00:00:00", "0").Select(), r => yeti.GetContactIDFromRow(r) == contact);
			Assert.Equal(organisation, yeti.getContactsCompanyID(contact));
			Assert.Contains(yeti.getUpdatedCompanies(Past, "0").Select(), r => yeti.GetCompanyIDFromRow(r) == organisation);
			Assert.Contains(yeti.getUpdatedLearners("0000/00/00 00:00:00", "0").Select(), r => yeti.GetLearnerIDFromRow(r) == learner);
			yeti.ResetDataSets();
			// Filter expressions use the YETI column names Org_ID and learner_id.
			Assert.Empty(yeti.getUpdatedCompanies(Future, "0").Select("Org_ID = " + organisation));
			Assert.Empty(yeti.getUpdatedLearners(Future, "0").Select("learner_id = " + learner));
		}

		[Fact]
		public void YetiFindsInTheElinkTables()
		{
			string first = Contact("Lee");
			string second = Contact("Ray");
			string company = Company("Acme");
			Insert("insert into elink.cont_cy (idcontact, idcompany, kind) values (@a, @b, '0')", first, company);
			YETI_Connector yeti = new YETI_Connector(Yeti);
			Assert.Equal(first, yeti.FindExternalContact("Lee" + Unique, "Ann", ""));
			Assert.Equal(second, yeti.FindExternalContact("Ray" + Unique, "Ann", ""));
			// A company is found by email alone when the name is empty.
			Assert.Equal(company, yeti.FindExternalCompany("", "infoAcme" + Unique + "@example.org"));
			Assert.Equal("1", yeti.isContactCompanyLink(first, company));
			Assert.Equal("0", yeti.isContactCompanyLink(second, company));
			Assert.InRange(yeti.GetModifiedDate("company", company), DateTime.Now.AddMinutes(-5), DateTime.Now.AddMinutes(5));
			Assert.Equal(new DateTime(1900, 1, 1), yeti.GetModifiedDate("contact", "999999999"));
		}
	}
}
