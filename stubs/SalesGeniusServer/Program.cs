// Stand-in for the vendor's server that the 002 Outlook add-in talks to, which cannot be had here.
// Written from the add-in's calls. It serves outlook/v1/entryPoint.php with the fn= calls that the
// add-in makes and the "OK: " / "Error: " replies that it parses, the pages that the add-in opens
// in a browser, and the tracked links (t/<code>) of the bodies it makes. It keeps its data
// (users, contacts, opt-outs, activities, tracked links, error reports, debug files) in
// salesgenius.xml in its data folder.
//   SalesGeniusServer PORT [DATADIR] [--min-version=V] [--latest-version=V]
//   SalesGeniusServer adduser DATADIR LOGIN PASSWORD NAME
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using System.Xml.Serialization;
using Org.BouncyCastle.Crypto.Engines;
using Org.BouncyCastle.Crypto.Paddings;
using Org.BouncyCastle.Crypto.Parameters;

namespace SalesGeniusServer
{
	public class User { public string Login, PasswordMD5, Name; }
	public class Contact { public int ID; public string Email; }
	public class OptOut { public string Owner, Email; }
	public class Recipient { public string Email, FullName, FirstName, LastName, Phone, Company, EntryID; }
	public class Activity
	{
		public int ID;
		public string Encoded, Owner, FromName, FromEmail, Subject, Html;
		public bool ViaSMTP, Active;
		public List<Recipient> Recipients = new List<Recipient>();
	}
	public class Token { public string Code, Kind, Url, Email; public int ActivityID, Hits; }
	public class Report { public string Kind, User, Time, Text; }

	/// <summary>All that the server keeps, written whole to salesgenius.xml after each change.</summary>
	public class Store
	{
		public string Key;
		public int LastID;
		public List<User> Users = new List<User>();
		public List<Contact> Contacts = new List<Contact>();
		public List<OptOut> OptOuts = new List<OptOut>();
		public List<Activity> Activities = new List<Activity>();
		public List<Token> Tokens = new List<Token>();
		public List<Report> Reports = new List<Report>();

		[XmlIgnore] public string File;

		public static Store Load(string dir)
		{
			Directory.CreateDirectory(dir);
			string file = Path.Combine(dir, "salesgenius.xml");
			Store store;
			if (System.IO.File.Exists(file))
				using (var reader = new StreamReader(file))
					store = (Store)new XmlSerializer(typeof(Store)).Deserialize(reader);
			else
				store = new Store { Key = Server.RandomHex(16) };
			store.File = file;
			return store;
		}

		public void Save()
		{
			using (var writer = new StreamWriter(File))
				new XmlSerializer(typeof(Store)).Serialize(writer, this);
		}

		public int NextID() { return ++LastID; }

		public Contact ContactFor(string email, bool create)
		{
			Contact c = Contacts.FirstOrDefault(x => Same(x.Email, email));
			if (c == null && create && email != "")
				Contacts.Add(c = new Contact { ID = NextID(), Email = email });
			return c;
		}

		public bool IsOptedOut(string owner, string email)
		{
			return OptOuts.Any(o => Same(o.Owner, owner) && Same(o.Email, email));
		}

		public static bool Same(string a, string b) { return string.Equals(a, b, StringComparison.OrdinalIgnoreCase); }
	}

	public class Server
	{
		readonly Store store;
		readonly string rewriter, minVersion, latestVersion;
		readonly HashSet<string> seeds = new HashSet<string>();
		static readonly Random random = new Random();

		public Server(Store store, string rewriter, string minVersion, string latestVersion)
		{
			this.store = store;
			this.rewriter = rewriter;
			this.minVersion = minVersion;
			this.latestVersion = latestVersion;
		}

		public static int Main(string[] args)
		{
			if (args.Length == 5 && args[0] == "adduser")
			{
				Store s = Store.Load(args[1]);
				s.Users.RemoveAll(u => Store.Same(u.Login, args[2]));
				s.Users.Add(new User { Login = args[2], PasswordMD5 = MD5(args[3]), Name = args[4] });
				s.ContactFor(args[2], true);
				s.Save();
				return 0;
			}
			if (args.Length < 1)
			{
				Console.Error.WriteLine("usage: SalesGeniusServer PORT [DATADIR] [--min-version=V] [--latest-version=V]\n       SalesGeniusServer adduser DATADIR LOGIN PASSWORD NAME");
				return 2;
			}
			int port = int.Parse(args[0]);
			string dir = args.Length > 1 && !args[1].StartsWith("--") ? args[1] : "salesgenius-data";
			string min = Option(args, "--min-version="), latest = Option(args, "--latest-version=");
			var server = new Server(Store.Load(dir), "127.0.0.1:" + port, min, latest);
			var listener = new HttpListener();
			listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
			listener.Start();
			Console.WriteLine("SalesGenius stand-in server on http://127.0.0.1:" + port + "/, data in " + Path.GetFullPath(dir));
			while (true)
			{
				HttpListenerContext ctx = listener.GetContext();
				try
				{
					server.Handle(ctx);
				}
				catch (Exception ex)
				{
					Console.Error.WriteLine(ex);
					try { Reply(ctx.Response, 500, "text/plain", ex.Message); } catch { }
				}
			}
		}

		static string Option(string[] args, string name)
		{
			string a = args.FirstOrDefault(x => x.StartsWith(name));
			return a == null ? "" : a.Substring(name.Length);
		}

		void Handle(HttpListenerContext ctx)
		{
			HttpListenerRequest req = ctx.Request;
			NameValueCollection p = HttpUtility.ParseQueryString(req.Url.Query, Encoding.UTF8);
			if (req.HttpMethod == "POST")
				using (var reader = new StreamReader(req.InputStream, Encoding.UTF8))
					p.Add(HttpUtility.ParseQueryString(reader.ReadToEnd(), Encoding.UTF8));
			string path = req.Url.AbsolutePath;
			Console.WriteLine(req.HttpMethod + " " + path + " fn=" + p["fn"]);
			if (path == "/outlook/v1/entryPoint.php" && p["fn"] == "loginRedirect")
				Reply(ctx.Response, 200, "text/html", LoginRedirect(p));
			else if (path == "/outlook/v1/entryPoint.php")
				Reply(ctx.Response, 200, "text/plain", EntryPoint(p["fn"] ?? "", p));
			else if (path == "/outlook/v1/redirect.php")
				Reply(ctx.Response, 200, "text/html", Page("SalesGenius help", "Topic: " + p["to"]));
			else if (path == "/account/index.php")
				Reply(ctx.Response, 200, "text/html", Page("SalesGenius account", "Please log in."));
			else if (path.StartsWith("/t/"))
				Track(ctx.Response, path.Substring(3));
			else
				Reply(ctx.Response, 404, "text/plain", "Not found");
		}

		string EntryPoint(string fn, NameValueCollection p)
		{
			switch (fn)
			{
				case "getSeed":
					string seed = RandomHex(16);
					seeds.Add(seed);
					return "OK: " + seed;
				case "encryptBlowfishValue":
					return "OK: " + Blowfish(true, p["value"] ?? "");
				case "getRewriterDomains":
					return "OK: " + rewriter;
				case "checkVersion":
					return "OK: " + CheckVersion(p["curVersion"] ?? "");
				case "testLogin":
					return "OK: " + (Login(p) != null ? "Login successful" : "Invalid login account or password");
				case "reportError":
				case "sendDebugData":
					seeds.Remove(p["seed"] ?? "");
					store.Reports.Add(new Report { Kind = fn, User = p["userName"], Time = DateTime.UtcNow.ToString("o"), Text = p["data"] });
					store.Save();
					return "OK: OK";
			}
			User user = Login(p);
			if (user == null)
				return "Error: Invalid login account or password";
			switch (fn)
			{
				case "getCustomerName":
					return "OK: " + user.Name;
				case "countOptedOutEmails":
					return "OK: " + OptedOut(user, p["emails"]).Count;
				case "getOptedOutEmails":
					return "OK: " + string.Join("\r\n", OptedOut(user, p["emails"]));
				case "countLinks":
					return "OK: " + CountLinks(p["htmlBody"] ?? "");
				case "startActivity":
					return StartActivity(user, p);
				case "getBody":
					return GetBody(user, p["activityID"], p["toEmail"] ?? "", p["htmlBody"] ?? "");
				case "getContactIDForEmail":
					Contact c = store.ContactFor(p["email"] ?? "", false);
					return "OK: " + (c == null ? 0 : c.ID);
				case "activateActivity":
					Activity a = Find(user, p["activityID"]);
					if (a == null)
						return "Error: Unknown activity";
					a.Active = true;
					store.Save();
					return "OK: Activated";
			}
			return "Error: Unknown function " + fn;
		}

		/// <summary>The user whose password hash matches MD5(seed + MD5(password)) for a seed that this server gave and that is used once.</summary>
		User Login(NameValueCollection p)
		{
			string seed = p["seed"] ?? "";
			User user = store.Users.FirstOrDefault(u => Store.Same(u.Login, p["userName"]));
			if (!seeds.Remove(seed) || user == null)
				return null;
			return string.Equals(MD5(seed + user.PasswordMD5), p["userPasswordMD5"], StringComparison.OrdinalIgnoreCase) ? user : null;
		}

		string LoginRedirect(NameValueCollection p)
		{
			string value = p["value"] ?? "";
			string seed = p["seed"] ?? "";
			User user = Blowfish(false, value) == seed ? Login(p) : null;
			if (user == null)
				return Page("SalesGenius account", "Please log in.");
			return Page("SalesGenius account", "Logged in as " + HttpUtility.HtmlEncode(user.Name) + " (" + HttpUtility.HtmlEncode(user.Login) + ").");
		}

		string CheckVersion(string current)
		{
			if (minVersion != "" && new Version(current) < new Version(minVersion))
				return "Incompatible";
			if (latestVersion != "" && new Version(current) < new Version(latestVersion))
				return "Compatible";
			return "OK";
		}

		List<string> OptedOut(User user, string emails)
		{
			return (emails ?? "").Split(',').Where(e => e != "" && store.IsOptedOut(user.Login, e))
				.Distinct(StringComparer.OrdinalIgnoreCase).ToList();
		}

		static readonly Regex anchor = new Regex("<a\\s[^>]*href\\s*=\\s*[\"']?(https?://[^\"'\\s>]+)[^>]*>(.*?)</a>", RegexOptions.IgnoreCase | RegexOptions.Singleline);
		static readonly Regex href = new Regex("href\\s*=\\s*\"(https?://[^\"]+)\"", RegexOptions.IgnoreCase);

		/// <summary>The number of links, or -99 when one is already rewritten, then a line "link TAB text" for each link whose text names another host.</summary>
		string CountLinks(string html)
		{
			var result = new StringBuilder();
			int count = 0;
			bool converted = false;
			foreach (Match m in anchor.Matches(html))
			{
				string link = m.Groups[1].Value;
				string text = Regex.Replace(m.Groups[2].Value, "<[^>]*>", "").Trim();
				count++;
				converted |= link.ToLower().Contains(rewriter);
				Match shown = Regex.Match(text, "^(?:https?://)?((?:[\\w\\-]+\\.)+[\\w\\-]+)\\S*$", RegexOptions.IgnoreCase);
				if (shown.Success && (text.StartsWith("http", StringComparison.OrdinalIgnoreCase) || text.StartsWith("www.", StringComparison.OrdinalIgnoreCase))
					&& !Store.Same(shown.Groups[1].Value, new Uri(link).Host))
					result.Append("\r\n" + link + "\t" + text);
			}
			return (converted ? -99 : count) + result.ToString();
		}

		string StartActivity(User user, NameValueCollection p)
		{
			var a = new Activity
			{
				ID = store.NextID(), Encoded = RandomHex(12), Owner = user.Login, ViaSMTP = p["sendViaMGSMTP"] == "True",
				FromName = p["fromName"], FromEmail = p["fromEmail"], Subject = p["subject"], Html = p["htmlBody"] ?? ""
			};
			foreach (string line in (p["toInfo"] ?? "").Split('\r').Where(l => l != ""))
			{
				string[] c = line.Split('\t').Concat(Enumerable.Repeat("", 7)).ToArray();
				a.Recipients.Add(new Recipient { Email = c[0], FullName = c[1], FirstName = c[2], LastName = c[3], Phone = c[4], Company = c[5], EntryID = c[6] });
				store.ContactFor(c[0], true);
			}
			if (a.Recipients.Count == 0)
				return "Error: This e-mail has no recipients.";
			store.Activities.Add(a);
			store.Save();
			return "OK: " + a.ID + "\t" + a.Encoded;
		}

		Activity Find(User user, string id)
		{
			return store.Activities.FirstOrDefault(a => a.ID.ToString() == id && Store.Same(a.Owner, user.Login));
		}

		/// <summary>The body for one recipient: its links go through tracked links, the image bug and an opt-out link are filled in. Activity "0" is a test mail with the body given.</summary>
		string GetBody(User user, string activityID, string toEmail, string html)
		{
			int id = 0;
			if (activityID != "0")
			{
				Activity a = Find(user, activityID);
				if (a == null || !a.Recipients.Any(r => Store.Same(r.Email, toEmail)))
					return "Error: Unknown activity or recipient";
				if (store.IsOptedOut(user.Login, toEmail))
					return "Error: Contact opted out";
				id = a.ID;
				html = a.Html;
			}
			html = href.Replace(html, m => m.Groups[1].Value.ToLower().Contains(rewriter) ? m.Value : "href=\"" + TokenUrl("link", id, toEmail, m.Groups[1].Value) + "\"");
			html = html.Replace("[[IMGBUGLINK]]", TokenUrl("open", id, toEmail, ""));
			string optOut = TokenUrl("optout", id, toEmail, "");
			if (html.Contains("[OPTOUTLINK]"))
				html = html.Replace("[OPTOUTLINK]", optOut);
			else
				html = Regex.Replace(html, "</body>", "<p><font size='1'>To opt out of receiving messages from this sender in the future, <a href='" + optOut + "'>please click here</a>.</font></p></body>", RegexOptions.IgnoreCase);
			store.Save();
			return "OK: " + html;
		}

		string TokenUrl(string kind, int activityID, string email, string url)
		{
			var t = new Token { Code = RandomHex(10), Kind = kind, ActivityID = activityID, Email = email, Url = url };
			store.Tokens.Add(t);
			return "http://" + rewriter + "/t/" + t.Code;
		}

		/// <summary>A tracked link: counts the hit, then redirects, answers the image bug, or records the opt-out.</summary>
		void Track(HttpListenerResponse response, string code)
		{
			Token t = store.Tokens.FirstOrDefault(x => x.Code == code);
			if (t == null)
			{
				Reply(response, 404, "text/plain", "Not found");
				return;
			}
			t.Hits++;
			Activity a = store.Activities.FirstOrDefault(x => x.ID == t.ActivityID);
			if (t.Kind == "optout" && a != null && !store.IsOptedOut(a.Owner, t.Email))
				store.OptOuts.Add(new OptOut { Owner = a.Owner, Email = t.Email });
			store.Save();
			if (t.Kind == "link")
			{
				response.Redirect(t.Url);
				response.Close();
			}
			else if (t.Kind == "open")
				Reply(response, 200, "image/gif", Convert.FromBase64String("R0lGODlhAQABAAAAACwAAAAAAQABAAA="));
			else
				Reply(response, 200, "text/html", Page("SalesGenius", "You will no longer receive e-mails from this sender."));
		}

		string Blowfish(bool encrypt, string value)
		{
			var cipher = new PaddedBufferedBlockCipher(new BlowfishEngine());
			cipher.Init(encrypt, new KeyParameter(Encoding.ASCII.GetBytes(store.Key)));
			try
			{
				if (encrypt)
					return BitConverter.ToString(cipher.DoFinal(Encoding.UTF8.GetBytes(value))).Replace("-", "");
				byte[] data = Enumerable.Range(0, value.Length / 2).Select(i => Convert.ToByte(value.Substring(i * 2, 2), 16)).ToArray();
				return Encoding.UTF8.GetString(cipher.DoFinal(data));
			}
			catch (Exception)
			{
				return null;
			}
		}

		static string Page(string title, string text)
		{
			return "<html><head><title>" + title + "</title></head><body><h1>" + title + "</h1><p>" + text + "</p></body></html>";
		}

		static void Reply(HttpListenerResponse response, int status, string type, string text)
		{
			Reply(response, status, type, Encoding.UTF8.GetBytes(text));
		}

		static void Reply(HttpListenerResponse response, int status, string type, byte[] data)
		{
			response.StatusCode = status;
			response.ContentType = type;
			response.ContentLength64 = data.Length;
			response.OutputStream.Write(data, 0, data.Length);
			response.Close();
		}

		/// <summary>Upper-case hex MD5 of the UTF-8 text, as the add-in makes its password hashes.</summary>
		public static string MD5(string text)
		{
			using (var md5 = System.Security.Cryptography.MD5.Create())
				return BitConverter.ToString(md5.ComputeHash(Encoding.UTF8.GetBytes(text))).Replace("-", "");
		}

		public static string RandomHex(int length)
		{
			var sb = new StringBuilder();
			lock (random)
				while (sb.Length < length)
					sb.Append(random.Next(16).ToString("x"));
			return sb.ToString();
		}
	}
}
