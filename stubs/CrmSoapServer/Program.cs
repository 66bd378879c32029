// Stand-in for the CRM's SOAP service that GarsaVik's ocrmsoap proxy calls (RPC/encoded SOAP 1.1,
// request and response namespace http://www.cynobex.co.uk). It serves only the operations that
// GarsaVik calls and keeps contacts, companies, external ids, sync dates, opportunities and
// invoice marks in memory for as long as it runs.
// Usage: mono CrmSoapServer.exe PORT [user:password ...]   (listens on 127.0.0.1:PORT)
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Security;
using System.Text;
using System.Xml;

namespace CrmSoapServer
{
	class Record
	{
		public int Id;
		public string Kind;	// "contact", "company" or "opportunity"
		public DateTime Modified;
		public Dictionary<string, string> Fields = new Dictionary<string, string>();
		public string this[string key] { get { string v; return Fields.TryGetValue(key, out v) ? v : ""; } }
	}

	class Program
	{
		const string Ns = "http://www.cynobex.co.uk";
		const string TypeNs = "http://localhost/soap/ocrmsoap";
		const string DateFormat = "yyyy-MM-dd HH:mm:ss";

		// Logical field names the details replies use, in the order of the update operations' parameters.
		static readonly string[] ContactFields = { "salutationtype", "firstname", "lastname", "phone", "mobile", "companyname", "companyemail", "homephone", "otherphone", "title", "fax", "department", "birthday", "email", "assistant", "assistantphone", "yahooid", "donotcall", "emailoptout", "assigned_user_id", "mailingstreet", "mailingcity", "mailingstate", "mailingzip", "mailingcountry", "othercity", "otherstreet", "otherstate", "otherzip", "othercountry", "description", "login", "password", "externalid", "externalcyid", "contacttype" };
		static readonly string[] CompanyFields = { "accountname", "phone", "website", "fax", "tickersymbol", "otherphone", "email1", "employees", "email2", "ownership", "rating", "industry", "siccode", "accounttype", "annual_revenue", "bill_street", "bill_city", "bill_state", "bill_code", "bill_country", "ship_street", "ship_city", "ship_state", "ship_code", "ship_country", "description", "externalid" };

		static readonly Dictionary<string, string> Users = new Dictionary<string, string>();
		static readonly Dictionary<int, Record> Records = new Dictionary<int, Record>();
		static readonly Dictionary<string, string> ExternalIds = new Dictionary<string, string>();	// crmid|tabid|app -> external id
		static readonly Dictionary<string, string> SynchDates = new Dictionary<string, string>();
		static readonly Dictionary<string, string> InvoicesDownloaded = new Dictionary<string, string>();
		static readonly List<string[]> OpportunityLinks = new List<string[]>();
		static int NextId = 1;

		static void Main(string[] args)
		{
			foreach (string user in args.Skip(1))
			{
				string[] parts = user.Split(new[] { ':' }, 2);
				Users[parts[0]] = parts.Length > 1 ? parts[1] : "";
			}
			HttpListener listener = new HttpListener();
			listener.Prefixes.Add("http://127.0.0.1:" + int.Parse(args[0]) + "/");
			listener.Start();
			Console.WriteLine("CRM SOAP stand-in listening on 127.0.0.1:" + args[0]);
			while (true)
			{
				HttpListenerContext context = listener.GetContext();
				try
				{
					Serve(context);
				}
				catch (Exception e)
				{
					Console.Error.WriteLine(e);
				}
			}
		}

		static void Serve(HttpListenerContext context)
		{
			string reply;
			int status = 200;
			if (context.Request.HttpMethod != "POST")
			{
				reply = "CRM SOAP stand-in";
			}
			else
			{
				try
				{
					XmlDocument request = new XmlDocument();
					request.Load(context.Request.InputStream);
					XmlElement call = FirstElement(request.DocumentElement.GetElementsByTagName("Body", "http://schemas.xmlsoap.org/soap/envelope/")[0]);
					List<KeyValuePair<string, string>> args = new List<KeyValuePair<string, string>>();
					foreach (XmlNode node in call.ChildNodes)
					{
						if (node is XmlElement)
							args.Add(new KeyValuePair<string, string>(node.LocalName, ((XmlElement) node).GetAttribute("nil", "http://www.w3.org/2001/XMLSchema-instance") == "true" ? "" : node.InnerText));
					}
					string result;
					lock (Records)
					{
						result = Call(call.LocalName, args);
					}
					reply = Envelope("<tns:" + call.LocalName + "Response xmlns:tns=\"" + Ns + "\">" + result + "</tns:" + call.LocalName + "Response>");
				}
				catch (Exception e)
				{
					status = 500;
					reply = Envelope("<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" + SecurityElement.Escape(e.Message) + "</faultstring></soap:Fault>");
				}
			}
			byte[] body = new UTF8Encoding(false).GetBytes(reply);
			context.Response.StatusCode = status;
			context.Response.ContentType = "text/xml; charset=utf-8";
			context.Response.ContentLength64 = body.Length;
			context.Response.OutputStream.Write(body, 0, body.Length);
			context.Response.Close();
		}

		static XmlElement FirstElement(XmlNode parent)
		{
			foreach (XmlNode node in parent.ChildNodes)
			{
				if (node is XmlElement)
					return (XmlElement) node;
			}
			throw new InvalidOperationException("The SOAP body holds no call.");
		}

		static string Envelope(string body)
		{
			return "<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\" xmlns:soapenc=\"http://schemas.xmlsoap.org/soap/encoding/\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\">"
				+ "<soap:Body soap:encodingStyle=\"http://schemas.xmlsoap.org/soap/encoding/\">" + body + "</soap:Body></soap:Envelope>";
		}

		static string Return(string value)
		{
			return "<return xsi:type=\"xsd:string\">" + SecurityElement.Escape(value ?? "") + "</return>";
		}

		static string Call(string op, List<KeyValuePair<string, string>> a)
		{
			Func<string, string> arg = name => a.Where(p => p.Key == name).Select(p => p.Value).FirstOrDefault() ?? "";
			switch (op)
			{
				case "LoginToVtiger":
				{
					string password;
					if (!Users.TryGetValue(arg("userid"), out password) || password != arg("password"))
						return Return("0");
					return Return((Users.Keys.ToList().IndexOf(arg("userid")) + 1).ToString());
				}
				case "MarkInvoiceDownloaded":
					InvoicesDownloaded[arg("id")] = ParseDate(arg("date")).ToString(DateFormat);
					return Return(arg("id"));
				case "contact_by_email":
					return ContactArray(Find("contact", r => r["email"].Equals(arg("email_address"), StringComparison.OrdinalIgnoreCase)));
				case "bravalin_update_contact_no_company":
					return Return(Save("contact", arg("id"), ContactFields, a.Skip(2).Select(p => p.Value).ToArray()));
				case "bravalin_update_company":
					return Return(Save("company", arg("id"), CompanyFields, a.Skip(2).Select(p => p.Value).ToArray()));
				case "bravalin_retrieve_contact_id":
					return Return(FirstId("contact", r => r["lastname"] == arg("name") && r["firstname"] == arg("firstname") && r["email"] == arg("email")));
				case "bravalin_retrieve_contact_details":
					return Return(Details("contact", arg("contactid"), null));
				case "bravalin_retrieve_contact_details_with_external":
					return Return(Details("contact", arg("contactid"), arg("app")));
				case "bravalin_retrieve_company_details":
					return Return(Details("company", arg("companyid"), null));
				case "bravalin_retrieve_modified_date_from_externalid":
				{
					string kind = arg("table").StartsWith("cont", StringComparison.OrdinalIgnoreCase) ? "contact" : "company";
					Record found = Find(kind, r => r[arg("keyfield")] == arg("externalid")).FirstOrDefault();
					return Return(found == null ? "0" : found.Modified.ToString(DateFormat));
				}
				case "bravalin_retrieve_modified_date":
				{
					Record found = Get(null, arg("crmid"));
					return Return(found == null ? "0" : found.Modified.ToString(DateFormat));
				}
				case "bravalin_retrieve_contact_id_by_externalid":
					return Return(ByExternalId("4", arg("externalid"), arg("app")));
				case "bravalin_retrieve_account_id_from_externalid":
					return Return(ByExternalId("6", arg("externalid"), arg("app")));
				case "bravalin_retrieve_account_id_nocreate":
					return Return(FirstId("company", r => r["accountname"] == arg("accountname") && r["email1"] == arg("email")));
				case "bravalin_retrieve_account_id_postcode":
					return Return(FirstId("company", r => r["accountname"] == arg("accountname") && r["bill_code"] == arg("postcode")));
				case "retrieve_synchdate":
				{
					string date;
					return Return(SynchDates.TryGetValue(arg("field"), out date) ? date : "0000/00/00 00:00:00");
				}
				case "set_synchdate":
					SynchDates[arg("field")] = ParseDate(arg("date")).ToString(DateFormat);
					return Return(SynchDates[arg("field")]);
				case "bravalin_get_updated_contact_ids":
					return Return(string.Concat(Updated(arg("modifiedtime")).Select(r => r.Id + "^")));
				case "bravalin_get_updated_contact_ids_with_external":
					return Return(string.Concat(Updated(arg("modifiedtime")).Select(r => r.Id + ":" + ExternalId(r.Id.ToString(), "4", arg("app")) + "^")));
				case "bravalin_set_external_id":
					if (Get(arg("tabid") == "6" ? "company" : "contact", arg("crmid")) == null)
						return Return("0");
					ExternalIds[arg("crmid") + "|" + arg("tabid") + "|" + arg("app")] = arg("externalid");
					return Return(arg("externalid"));
				case "bravalin_retrieve_external_id":
					// The caller sends the tab id (4 contact, 6 company) in this part.
					return Return(ExternalId(arg("crmid"), arg("externalid"), arg("app")));
				case "bravalin_make_contact_company_link":
				{
					Record contact = Get("contact", arg("contactid"));
					Record company = Get("company", arg("companyid"));
					if (contact == null || company == null)
						return Return("0");
					contact.Fields["account_id"] = company.Id.ToString();
					contact.Fields["companyname"] = company["accountname"];
					contact.Modified = DateTime.Now;
					return Return("1");
				}
				case "bravalin_retrieve_velbelio_opp_id":
					return Return(FirstId("opportunity", r => r["OppNumber"] == arg("projectnum")));
				case "bravalin_create_velbeliopotential":
				{
					foreach (string date in new[] { arg("OppStart"), arg("OppEnd") })
					{
						if (date != "")
							DateTime.ParseExact(date, "yyyy-MM-dd", CultureInfo.InvariantCulture);
					}
					string id = FirstId("opportunity", r => r["OppNumber"] == arg("OppNumber"));
					return Return(Save("opportunity", id, a.Select(p => p.Key).ToArray(), a.Select(p => p.Value).ToArray()));
				}
				case "bravalin_insertcontactopportunityrelationship":
					if (Get("contact", arg("contactid")) == null || Get("opportunity", arg("opportunityid")) == null)
						return Return("0");
					OpportunityLinks.Add(new[] { arg("contactid"), arg("opportunityid"), arg("relationship") });
					return Return(OpportunityLinks.Count.ToString());
			}
			throw new InvalidOperationException("Operation '" + op + "' is not served by this stand-in.");
		}

		static DateTime ParseDate(string text)
		{
			return DateTime.ParseExact(text.Replace('/', '-'), DateFormat, CultureInfo.InvariantCulture);
		}

		static IEnumerable<Record> Find(string kind, Func<Record, bool> match)
		{
			return Records.Values.Where(r => r.Kind == kind && match(r)).OrderBy(r => r.Id).ToList();
		}

		static string FirstId(string kind, Func<Record, bool> match)
		{
			Record found = Find(kind, match).FirstOrDefault();
			return found == null ? "0" : found.Id.ToString();
		}

		static Record Get(string kind, string id)
		{
			int key;
			Record found;
			if (!int.TryParse(id, out key) || !Records.TryGetValue(key, out found) || (kind != null && found.Kind != kind))
				return null;
			return found;
		}

		// Creates the record when id is blank, "0" or unknown, else updates it; returns its id.
		static string Save(string kind, string id, string[] names, string[] values)
		{
			Record record = Get(kind, id);
			if (record == null)
			{
				record = new Record { Id = NextId++, Kind = kind };
				Records[record.Id] = record;
			}
			for (int i = 0; i < names.Length && i < values.Length; i++)
				record.Fields[names[i]] = values[i];
			record.Modified = DateTime.Now;
			return record.Id.ToString();
		}

		static string Details(string kind, string id, string app)
		{
			Record record = Get(kind, id);
			if (record == null)
				return "0";
			StringBuilder text = new StringBuilder("id:" + record.Id + "^");
			foreach (KeyValuePair<string, string> field in record.Fields)
			{
				if (app == null || field.Key != "externalid")
					text.Append(field.Key + ":" + field.Value + "^");
			}
			if (app != null)
				text.Append("externalid:" + ExternalId(id, "4", app) + "^");
			return text.ToString();
		}

		static string ExternalId(string crmid, string tabid, string app)
		{
			string value;
			return ExternalIds.TryGetValue(crmid + "|" + tabid + "|" + app, out value) ? value : "0";
		}

		static string ByExternalId(string tabid, string externalid, string app)
		{
			foreach (KeyValuePair<string, string> link in ExternalIds)
			{
				string[] key = link.Key.Split('|');
				if (key[1] == tabid && key[2] == app && link.Value == externalid)
					return key[0];
			}
			return "0";
		}

		static IEnumerable<Record> Updated(string since)
		{
			DateTime after = since.StartsWith("0000") ? DateTime.MinValue : ParseDate(since);
			return Find("contact", r => r.Modified > after);
		}

		static string ContactArray(IEnumerable<Record> contacts)
		{
			StringBuilder items = new StringBuilder();
			foreach (Record r in contacts)
			{
				items.Append("<item xsi:type=\"t:contact_detail\">");
				string[][] parts = {
					new[] { "email_address", r["email"] }, new[] { "first_name", r["firstname"] }, new[] { "last_name", r["lastname"] },
					new[] { "primary_address_city", r["mailingcity"] }, new[] { "account_name", r["companyname"] },
					new[] { "account_id", r["account_id"] }, new[] { "id", r.Id.ToString() } };
				foreach (string[] part in parts)
					items.Append("<" + part[0] + " xsi:type=\"xsd:string\">" + SecurityElement.Escape(part[1]) + "</" + part[0] + ">");
				items.Append("</item>");
			}
			return "<return xmlns:t=\"" + TypeNs + "\" xsi:type=\"soapenc:Array\" soapenc:arrayType=\"t:contact_detail[" + contacts.Count() + "]\">" + items + "</return>";
		}
	}
}
