// Stand-in for the ELink server (which cannot be had): answers on http://127.0.0.1:PORT/elink.dll/api
// the SOAP commands that 005_RalteRelELinkProvider sends, and keeps its data in the local MariaDB
// (database elink, see schema.sql and README).
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net;
using System.Text;
using System.Xml;
using MySql.Data.MySqlClient;

namespace ELinkServer
{
	internal class Program
	{
		private const string SoapNs = "http://schemas.xmlsoap.org/soap/envelope";
		private const string ELinkNs = "http://www.elinksuite.com";
		private const string DataSource = "Server=127.0.0.1;Port=3306;User ID=obrovik;Password=obrovik;SslMode=None";

		// session id -> login name of its user, or "" while the session is not logged in
		private static readonly Dictionary<string, string> Sessions = new Dictionary<string, string>();

		private static void Main(string[] args)
		{
			using (MySqlConnection db = new MySqlConnection(DataSource))
			{
				db.Open();
				new MySqlScript(db, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql"))).Execute();
			}
			HttpListener listener = new HttpListener();
			string prefix = "http://127.0.0.1:" + int.Parse(args[0]) + "/";
			listener.Prefixes.Add(prefix);
			listener.Start();
			Console.WriteLine("ELink stand-in server on " + prefix + "elink.dll");
			while (true)
			{
				HttpListenerContext context = listener.GetContext();
				try { Handle(context); }
				catch (Exception e) { Console.Error.WriteLine(e); }
				finally { context.Response.Close(); }
			}
		}

		private static void Handle(HttpListenerContext context)
		{
			if (context.Request.HttpMethod != "POST" || !context.Request.Url.AbsolutePath.EndsWith("/elink.dll/api"))
			{
				context.Response.StatusCode = 404;
				return;
			}
			XmlDocument request = new XmlDocument();
			using (StreamReader reader = new StreamReader(context.Request.InputStream, Encoding.UTF8))
				request.LoadXml(reader.ReadToEnd());
			XmlNamespaceManager ns = new XmlNamespaceManager(request.NameTable);
			ns.AddNamespace("SOAP-ENV", SoapNs);
			XmlElement command = (XmlElement) request.SelectSingleNode("/SOAP-ENV:Envelope/SOAP-ENV:Body/*", ns);
			Cookie cookie = context.Request.Cookies["S_ID"];
			string sessionId = cookie == null ? null : cookie.Value;

			XmlDocument reply = new XmlDocument();
			XmlElement body = (XmlElement) reply.AppendChild(reply.CreateElement("SOAP-ENV", "Envelope", SoapNs))
				.AppendChild(reply.CreateElement("SOAP-ENV", "Body", SoapNs));
			((XmlElement) reply.DocumentElement).SetAttribute("xmlns:elink", ELinkNs);
			try
			{
				if (command == null) // an empty body asks for a new session
				{
					sessionId = Guid.NewGuid().ToString("N");
					Sessions[sessionId] = "";
					context.Response.AddHeader("Set-Cookie", "S_ID=" + sessionId + "; path=/");
				}
				else
					using (MySqlConnection db = new MySqlConnection(DataSource + ";Database=elink"))
					{
						db.Open();
						Execute(db, command, sessionId, body);
					}
			}
			catch (Exception e) when (e is ELinkFault || e is MySqlException || e is FormatException)
			{
				body.RemoveAll();
				XmlElement fault = (XmlElement) body.AppendChild(reply.CreateElement("SOAP-ENV", "Fault", SoapNs));
				fault.AppendChild(reply.CreateElement("faultcode")).InnerText = "SOAP-ENV:Server";
				fault.AppendChild(reply.CreateElement("faultstring")).InnerText = e.Message;
			}
			byte[] data = new UTF8Encoding(false).GetBytes(reply.OuterXml);
			context.Response.ContentType = "text/xml; charset=utf-8";
			context.Response.OutputStream.Write(data, 0, data.Length);
		}

		private static void Execute(MySqlConnection db, XmlElement command, string sessionId, XmlElement body)
		{
			XmlDocument reply = body.OwnerDocument;
			XmlElement data = command.FirstChild as XmlElement;
			string type = data == null ? null : data.GetAttribute("type");
			string user;
			if (command.NamespaceURI != ELinkNs)
				throw new ELinkFault("UNKNOWN_COMMAND");
			if (command.LocalName == "logout")
			{
				if (sessionId != null)
					Sessions.Remove(sessionId);
				return;
			}
			if (command.LocalName == "login")
			{
				if (sessionId == null || !Sessions.ContainsKey(sessionId))
					throw new ELinkFault("INVALID_SESSION");
				if (Scalar(db, "SELECT COUNT(*) FROM users WHERE login=@p0 AND password=SHA2(@p1, 256)", command.GetAttribute("login"), command.GetAttribute("password")) == 0)
					throw new ELinkFault("INVALID_LOGIN");
				if (Scalar(db, "SELECT COUNT(*) FROM aliases WHERE alias=@p0", command.GetAttribute("dbpath")) == 0)
					throw new ELinkFault("INVALID_ALIAS");
				Sessions[sessionId] = command.GetAttribute("login");
				return;
			}
			if (command.LocalName == "common" && type == "aliaslist")
			{
				XmlElement list = (XmlElement) body.AppendChild(reply.CreateElement("datacontainer"));
				using (MySqlDataReader reader = new MySqlCommand("SELECT alias FROM aliases ORDER BY alias", db).ExecuteReader())
					while (reader.Read())
						list.AppendChild(reply.CreateElement("ROW")).AppendChild(reply.CreateElement("alias")).InnerText = reader.GetString(0);
				return;
			}
			if (sessionId == null || !Sessions.TryGetValue(sessionId, out user) || user == "")
				throw new ELinkFault("NOT_LOGGED_IN");
			if (command.LocalName == "common" && type == "currentusername")
				body.AppendChild(reply.CreateElement("data")).InnerText = user;
			else if (command.LocalName == "common" && type == "executesqlquery")
				Query(db, data, body);
			else if (command.LocalName == "common" && type == "deleterow")
			{
				Entity entity = new Entity(db, data.GetAttribute("laptarget"));
				if (Update(db, "DELETE FROM `" + entity.Table + "` WHERE `" + entity.Key + "`=@p0", long.Parse(data.GetAttribute("keys"))) == 0)
					throw new ELinkFault("RECORD_NOT_FOUND");
			}
			else if (command.LocalName == "edit")
			{
				XmlElement result = (XmlElement) body.AppendChild(reply.CreateElement("elink", "edit", ELinkNs));
				result.SetAttribute("key", Edit(db, command).ToString());
			}
			else
				throw new ELinkFault("UNKNOWN_COMMAND");
		}

		/// <summary>Runs the query and answers its columns as ROWDEFINITION and its rows as ROW.</summary>
		private static void Query(MySqlConnection db, XmlElement data, XmlElement body)
		{
			XmlDocument reply = body.OwnerDocument;
			int recordCount = int.Parse(data.GetAttribute("recordcount"));
			bool blobs = data.GetAttribute("includeblobcontent") == "true";
			XmlElement container = (XmlElement) body.AppendChild(reply.CreateElement("datacontainer"));
			XmlElement definition = (XmlElement) container.AppendChild(reply.CreateElement("ROWDEFINITION"));
			XmlElement rows = (XmlElement) container.AppendChild(reply.CreateElement("ROWS"));
			using (MySqlDataReader reader = new MySqlCommand(data["SQL"].InnerText.Trim(), db).ExecuteReader())
			{
				string[] names = new string[reader.FieldCount];
				for (int i = 0; i < reader.FieldCount; i++)
				{
					names[i] = XmlConvert.EncodeLocalName(reader.GetName(i));
					XmlElement column = (XmlElement) definition.AppendChild(reply.CreateElement(names[i]));
					column.SetAttribute("TYPE", FieldType(reader.GetFieldType(i), reader.GetDataTypeName(i)));
					column.InnerText = reader.GetName(i);
				}
				for (int count = 0; count < recordCount && reader.Read(); count++)
				{
					XmlElement row = (XmlElement) rows.AppendChild(reply.CreateElement("ROW"));
					for (int i = 0; i < reader.FieldCount; i++)
					{
						XmlElement field = (XmlElement) row.AppendChild(reply.CreateElement(names[i]));
						object value = reader.GetValue(i);
						if (value is DBNull)
							field.SetAttribute("ISNULL", "true");
						else if (value is byte[])
							field.InnerText = blobs ? Convert.ToBase64String((byte[]) value) : "";
						else if (value is DateTime)
							field.InnerText = ((DateTime) value).ToString("yyyy-MM-dd HH:mm:ss");
						else
							field.InnerText = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture);
					}
				}
			}
		}

		private static string FieldType(Type type, string dataTypeName)
		{
			if (type == typeof(byte[])) return "ftBlob";
			if (type == typeof(DateTime)) return "ftDateTime";
			if (type == typeof(double) || type == typeof(float) || type == typeof(decimal)) return "ftFloat";
			if (type == typeof(int) || type == typeof(short) || type == typeof(sbyte) || type == typeof(byte) || type == typeof(ushort)) return "ftInteger";
			if (type == typeof(long) || type == typeof(uint) || type == typeof(ulong)) return "ftLargeint";
			if (type == typeof(string) && dataTypeName.EndsWith("TEXT")) return "ftMemo";
			return "ftString";
		}

		/// <summary>Inserts (key 0) or updates the entity with its details, attachments, users and
		/// reference, all or nothing, and returns its key.</summary>
		private static long Edit(MySqlConnection db, XmlElement edit)
		{
			Entity entity = new Entity(db, edit.GetAttribute("target"));
			long key = long.Parse(edit.GetAttribute("key"));
			using (MySqlTransaction transaction = db.BeginTransaction())
			{
				string path = null;
				foreach (XmlElement part in edit.SelectNodes("*"))
				{
					List<string> fields = new List<string>();
					List<object> values = new List<object>();
					foreach (XmlElement field in part.SelectNodes("*"))
					{
						fields.Add(field.LocalName);
						values.Add(field.InnerText);
					}
					if (part.Name == "update" && key == 0)
					{
						entity.Check(fields);
						string columns = fields.Count == 0 ? "" : "`" + string.Join("`,`", fields) + "`";
						Update(db, "INSERT INTO `" + entity.Table + "` (" + columns + ") VALUES (" + Parameters(fields.Count, ",") + ")", values.ToArray());
						key = Scalar(db, "SELECT LAST_INSERT_ID()");
					}
					else if (part.Name == "update" || part.Name == "reference")
					{
						if (part.Name == "reference")
						{
							fields.Add("reference");
							values.Add(int.Parse(part.InnerText));
						}
						entity.Check(fields);
						if (Scalar(db, "SELECT COUNT(*) FROM `" + entity.Table + "` WHERE `" + entity.Key + "`=@p0", key) == 0)
							throw new ELinkFault("RECORD_NOT_FOUND");
						if (fields.Count > 0)
						{
							values.Add(key);
							Update(db, "UPDATE `" + entity.Table + "` SET " + Parameters(fields, ",") + " WHERE `" + entity.Key + "`=@p" + fields.Count, values.ToArray());
						}
					}
					else if (part.Name == "insertdetail" || part.Name == "updatedetail")
					{
						Entity detail = new Entity(db, part.GetAttribute("detail"));
						Entity link = new Entity(db, entity.Table + "_" + detail.Table, entity.Key, detail.Key);
						long detailKey = long.Parse(part.GetAttribute("detailkey"));
						if (part.Name == "insertdetail")
							Update(db, "INSERT IGNORE INTO `" + link.Table + "` (`" + entity.Key + "`,`" + detail.Key + "`) VALUES (@p0,@p1)", key, detailKey);
						else if (fields.Count > 0)
						{
							link.Check(fields);
							values.Add(key);
							values.Add(detailKey);
							Update(db, "UPDATE `" + link.Table + "` SET " + Parameters(fields, ",") + " WHERE `" + entity.Key + "`=@p" + fields.Count
								+ " AND `" + detail.Key + "`=@p" + (fields.Count + 1), values.ToArray());
						}
					}
					else if (part.Name == "insertattachment")
						path = part.GetAttribute("path");
					else if (part.Name == "updateattachment" && path != null)
					{
						Update(db, "INSERT INTO attachments (target, targetkey, path, content) VALUES (@p0,@p1,@p2,@p3)",
							entity.Table, key, path, Convert.FromBase64String(part.InnerText));
						path = null;
					}
					else if (part.Name == "setusers")
					{
						if (part.GetAttribute("clear") == "true")
							Update(db, "DELETE FROM entityusers WHERE target=@p0 AND targetkey=@p1", entity.Table, key);
						foreach (object user in values)
							Update(db, "INSERT IGNORE INTO entityusers (target, targetkey, iduser) VALUES (@p0,@p1,@p2)", entity.Table, key, int.Parse((string) user));
					}
					else
						throw new ELinkFault("UNKNOWN_EDIT_PART " + part.Name);
				}
				transaction.Commit();
			}
			return key;
		}

		private static string Parameters(int count, string separator)
		{
			string[] names = new string[count];
			for (int i = 0; i < count; i++)
				names[i] = "@p" + i;
			return string.Join(separator, names);
		}

		private static string Parameters(List<string> fields, string separator)
		{
			string[] sets = new string[fields.Count];
			for (int i = 0; i < fields.Count; i++)
				sets[i] = "`" + fields[i] + "`=@p" + i;
			return string.Join(separator, sets);
		}

		private static MySqlCommand Command(MySqlConnection db, string sql, object[] values)
		{
			MySqlCommand command = new MySqlCommand(sql, db);
			for (int i = 0; i < values.Length; i++)
				command.Parameters.AddWithValue("@p" + i, values[i]);
			return command;
		}

		private static int Update(MySqlConnection db, string sql, params object[] values)
		{
			return Command(db, sql, values).ExecuteNonQuery();
		}

		private static long Scalar(MySqlConnection db, string sql, params object[] values)
		{
			return Convert.ToInt64(Command(db, sql, values).ExecuteScalar());
		}

		/// <summary>A table of the elink database, its key column and its other columns. Only names
		/// found here are put into SQL text.</summary>
		private class Entity
		{
			public string Table;
			public string Key;
			private List<string> _columns = new List<string>();

			/// <summary>An entity table: one whose primary key is AUTO_INCREMENT.</summary>
			public Entity(MySqlConnection db, string target) : this(db, target.ToLowerInvariant(), null, null)
			{
				if (Key == null)
					throw new ELinkFault("UNKNOWN_TARGET " + target);
			}

			/// <summary>A detail link table, keyed by the two entities' key columns.</summary>
			public Entity(MySqlConnection db, string table, string key, string detailKey)
			{
				MySqlCommand command = Command(db, "SELECT COLUMN_NAME, EXTRA FROM information_schema.COLUMNS WHERE TABLE_SCHEMA=DATABASE() AND TABLE_NAME=@p0", new object[] {table});
				using (MySqlDataReader reader = command.ExecuteReader())
					while (reader.Read())
					{
						if (reader.GetString(1).Contains("auto_increment"))
							Key = reader.GetString(0);
						else if (reader.GetString(0) != key && reader.GetString(0) != detailKey)
							_columns.Add(reader.GetString(0).ToLowerInvariant());
					}
				if (_columns.Count == 0 && Key == null)
					throw new ELinkFault("UNKNOWN_TARGET " + table);
				Table = table;
			}

			public void Check(List<string> fields)
			{
				foreach (string field in fields)
					if (!_columns.Contains(field.ToLowerInvariant()))
						throw new ELinkFault("UNKNOWN_FIELD " + field);
			}
		}

		private class ELinkFault : Exception
		{
			public ELinkFault(string message) : base(message) {}
		}
	}
}
