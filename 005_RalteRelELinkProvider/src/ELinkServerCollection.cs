using System;
using System.Collections;
using System.IO;
using System.Globalization;
using Microsoft.Win32;

namespace RalteRel.ELinkProvider
{
	/// <summary>
	/// Collection of ELinkServers objects.
	/// </summary>
	internal class ELinkServerCollection : CollectionBase
	{
		private const double BILLS_SECONDS = 429.4967296;
		private const double KNOWN_DATE_BILLS = 29474493;
		private const double KNOWN_DATE_PIPS = 498819072;
		private DateTime KNOWN_DATE = DateTime.FromFileTimeUtc(0).AddSeconds(KNOWN_DATE_BILLS * BILLS_SECONDS + KNOWN_DATE_PIPS / 10000000);

		public ELinkServer this[int index]
		{
			get { return(ELinkServer) InnerList[index]; }
		}

		/// <summary>
		/// Adds an ELinkServer object to the collection.
		/// </summary>
		public void Add(ELinkServer server) 
		{
			InnerList.Add(server);
		}

		/// <summary>
		/// Queries the computer for all available ELinkServers.
		/// </summary>
		public void Refresh()
		{
			Clear();
			DirectoryInfo di = GetCookieFolder();

			if ((di != null))
			{
				try 
				{
					foreach (FileInfo f in di.GetFiles("*eLink*"))
					{
						try
						{
							FileStream fs = f.OpenRead();
							StreamReader sr = new StreamReader(fs);
						
							string contents = sr.ReadToEnd();
							sr.Close();
							fs.Close();

							string[] lines = contents.Split("\n".ToCharArray());

							// Since we don't know what characters being parsed belong to, simply split into
							// different pieces and build a URI we can create an ELinkServer object.
							if (lines.Length > 7)
							{
								try
								{
									DateTime expires = GetCookieDateTime(Double.Parse(lines[4], CultureInfo.InvariantCulture), Double.Parse(lines[5], CultureInfo.InvariantCulture));
									DateTime created = GetCookieDateTime(Double.Parse(lines[6], CultureInfo.InvariantCulture), Double.Parse(lines[7], CultureInfo.InvariantCulture));
									ELinkServer server = new ELinkServer(new Uri("http://" + lines[2]));
									server.CookieExpires = expires;
									server.CookieCreated = created;
									Add(server);
								}
								catch (UriFormatException)
								{}
								catch (FormatException)
								{}
								catch (OverflowException)
								{}
							}

							// Do nothing; the cookie is accessed by a different thread, different process, etc.
							// The cookie will be "updated" the next time the ELink Explorer executes.
						}
						catch (UnauthorizedAccessException)
						{}
						catch (IOException)
						{}
					}

					Sort();
				}
				catch (DirectoryNotFoundException)
				{}
				catch (System.Security.SecurityException) 
				{
					// No sense in proceeding! If access to the local computer's file system is not
					// allowed, then this object will never find any ELinkServers to connect to!
				}
			}
		}

		/// <summary>
		/// Sorts the collection of cookie-to-ELinkServer objects.
		/// </summary>
		private void Sort()
		{
			InnerList.Sort(new ELinkServerCookieCreateComparer());
			InnerList.Reverse();
		}

		/// <summary>
		/// Returns a Cookies directory; if this is not the first time a developer 
		/// has accessed eLink, returns the Cookies folder from the first available 
		/// username.
		/// </summary>
		private DirectoryInfo GetCookieFolder()
		{
			try 
			{
				// Access the Microsoft Windows CurrentVersion Explorer key.
				RegistryKey rk = Registry.CurrentUser.OpenSubKey(@"Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders");
				if (rk == null)
					return null;
				
				// Grab the Cookies folder name.
				object v = rk.GetValue("Cookies");
				rk.Close();
				if (v == null)
					return null;
				string d = v.ToString();

				// Access to the Cookies folder in the User profile.
				return new DirectoryInfo(d);
			}
			catch (System.Security.SecurityException)
			{}
			catch (ArgumentException)
			{}
			
			return null;
		}

		/// <summary>
		/// Convert a pair of pips and bills (bytes 1-4 and 5-8 of a cookie timestamp,
		/// respectively) to an actual .NET DateTime object.
		/// </summary>
		private DateTime GetCookieDateTime(double pips, double bills)
		{
			// Figure out the offset of the cookie timestamps from the actual date.
			const double bills_offset = KNOWN_DATE_BILLS * BILLS_SECONDS;
			const double pips_offset = 49.8819072;  // offset/10000000
			const double known_date_double = bills_offset + pips_offset;

			// Now convert these to seconds.
			double dbl_bills = bills * BILLS_SECONDS;
			double dbl_pips = pips/10000000;

			double timestamp = dbl_bills + dbl_pips;
			double result = timestamp - known_date_double;

			try 
			{
				return KNOWN_DATE.AddSeconds(result);
			}
			catch (ArgumentOutOfRangeException)
			{
				return DateTime.MaxValue;
			}
		}
	}
}
