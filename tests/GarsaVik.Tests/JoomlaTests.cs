/*
 * Integration tests for Joomla_Connector and Joomla_Oblelix_Connector against the joomla database.
 * Each test creates members from BRAVALIN_Entity field strings, then uses Scalar to check the rows
 * that land in the users, profiles and ACL tables. Members are then found by login and password,
 * updated and listed by modified date. Both connectors take the users, profiles, acl and group-map
 * table names in that order.
 */
using System;
using System.Data;
using MySql.Data.MySqlClient;
using Xunit;

namespace GarsaVik.Tests
{
	// Runs against the joomla database (006_GarsaVik/joomla.sql) on the local MariaDB.
	public class JoomlaTests
	{
		const string Connection = "Server=127.0.0.1;Port=3306;Database=joomla;Uid=obrovik;Pwd=obrovik;SslMode=None";
		readonly string Unique = Guid.NewGuid().ToString("N").Substring(0, 10);

		BRAVALIN_Entity Member(string login)
		{
			// The login is both the username and the email's local part; the password is
			// "pw"+Unique.
			return new BRAVALIN_Entity("contact", "firstname:Ann^lastname:Lee^email:" + login + "@example.org^login:" + login + "^password:pw" + Unique + "^phone:0113^mailingcity:Leeds^");
		}

		static object Scalar(string sql, string id)
		{
			using (MySqlConnection connection = new MySqlConnection(Connection))
			{
				connection.Open();
				MySqlCommand command = new MySqlCommand(sql, connection);
				command.Parameters.AddWithValue("@id", id);
				return command.ExecuteScalar();
			}
		}

		[Fact]
		public void CreatesFindsAndUpdatesContact()
		{
			Joomla_Connector joomla = new Joomla_Connector(Connection, "users", "profiles", "acl", "aclgroupmap");
			string id = joomla.CreateContact(Member("a" + Unique));
			string second = joomla.CreateContact(Member("b" + Unique));
			Assert.NotEqual("0", id);
			Assert.NotEqual(id, second);
			Assert.Equal("Lee", Scalar("select lastname from profiles where id = @id", id));
			// The second member's group, reached through acl by aro_id, is expected to be 18.
			Assert.Equal(18L, Convert.ToInt64(Scalar("select group_id from aclgroupmap inner join acl on acl.aro_id = aclgroupmap.aro_id where acl.value = @id", second)));
			Assert.Equal(id, joomla.FindExternalContact("a" + Unique, "pw" + Unique));
			Assert.Equal(second, joomla.FindExternalContact("b" + Unique, "pw" + Unique));
			// An empty password does not match, giving "0".
			Assert.Equal("0", joomla.FindExternalContact("a" + Unique, ""));
			// A value may hold a colon, as this password does.
			BRAVALIN_Entity colon = Member("d" + Unique);
			colon.SetFieldValues("password:pw:" + Unique + "^");
			// The lookup must match the whole value "pw:"+Unique, so only the first colon
			// separates name from value.
			Assert.Equal(joomla.CreateContact(colon), joomla.FindExternalContact("d" + Unique, "pw:" + Unique));

			BRAVALIN_Entity changed = Member("c" + Unique);
			changed.SetFieldValue("lastname", "Leigh");
			// Success comes back as a message string; the login also changes the stored username,
			// as the next assertions show.
			Assert.Equal("Contact successfully updated from BRAVALIN record", joomla.UpdateContact(id, changed));
			Assert.Equal("Leigh", Scalar("select lastname from profiles where id = @id", id));
			Assert.Equal("c" + Unique, Scalar("select username from users where id = @id", id));
		}

		[Fact]
		public void RefusesContactWithoutLogin()
		{
			Joomla_Connector joomla = new Joomla_Connector(Connection, "users", "profiles", "acl", "aclgroupmap");
			// A login of a single space is refused with "0".
			Assert.Equal("0", joomla.CreateContact(Member(" ")));
		}

		[Fact]
		public void ListsChangedContactsAndModifiedDate()
		{
			Joomla_Connector joomla = new Joomla_Connector(Connection, "users", "profiles", "acl", "aclgroupmap");
			string id = joomla.CreateContact(Member("d" + Unique));
			Assert.Contains(joomla.getUpdatedContacts("0000/00/00 00:00:00").Select(), r => joomla.GetContactIDFromRow(r) == id);
			joomla.ResetDataSets();
			Assert.Empty(joomla.getUpdatedContacts(DateTime.Now.AddDays(1).ToString("yyyy-MM-dd HH:mm:ss")).Select("id = " + id));
			DataRow row = joomla.getUpdatedContacts(DateTime.Now.AddDays(-1).ToString("yyyy-MM-dd HH:mm:ss")).Select("id = " + id)[0];
			Assert.InRange(joomla.GetContactModDateFromRow(row), DateTime.Now.AddMinutes(-5), DateTime.Now.AddMinutes(5));
			// Port 1 makes the connection fail; GetModifiedDate then gives the year-1900 default
			// instead of throwing.
			Assert.Equal(new DateTime(1900, 1, 1), new Joomla_Connector(Connection.Replace("3306", "1"), "users", "profiles", "acl", "aclgroupmap").GetModifiedDate("profiles", id));
		}

		[Fact]
		public void OblelixCreatesUpdatesAndDatesContactAndCompany()
		{
			// Allow Zero Datetime lets MySqlClient read zero dates in this database; this
			// connector writes city to cb_town and industry to cb_companysector.
			Joomla_Oblelix_Connector oblelix = new Joomla_Oblelix_Connector(Connection + ";Allow Zero Datetime=True", "users", "profiles", "acl", "aclgroupmap");
			string id = oblelix.CreateContact(Member("e" + Unique));
			Assert.NotEqual(id, oblelix.CreateContact(Member("f" + Unique)));
			Assert.Equal("Leeds", Scalar("select cb_town from profiles where id = @id", id));
			Assert.Equal(id, oblelix.FindExternalContact("e" + Unique, "pw" + Unique));
			Assert.Equal("Contact successfully updated from BRAVALIN record", oblelix.UpdateContact(id, Member("e" + Unique)));

			BRAVALIN_Entity company = new BRAVALIN_Entity("company", "accountname:Acme^industry:Building^bill_code:LS1^");
			// Company details are written against the member's own id.
			Assert.Equal("Company Details successfully updated from BRAVALIN record", oblelix.UpdateCompany(id, company));
			Assert.Equal("Building", Scalar("select cb_companysector from profiles where id = @id", id));
			Assert.Contains(oblelix.getUpdatedContacts("0000/00/00 00:00:00").Select(), r => oblelix.GetContactIDFromRow(r) == id);
			Assert.InRange(oblelix.GetModifiedDate("profiles", id), DateTime.Now.AddMinutes(-5), DateTime.Now.AddMinutes(5));
		}
	}
}
