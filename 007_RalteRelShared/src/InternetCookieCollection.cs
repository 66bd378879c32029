using System;
using System.Runtime.InteropServices;
using System.Text;
using System.Collections.Specialized;
using System.Net;
using System.ComponentModel;

namespace RalteRel.Shared
{
	/// <summary>
	///		Collection of the internet cookies Windows stores for a url.
	/// </summary>
	[SerializableAttribute]
	public class InternetCookieCollection : NameObjectCollectionBase
	{
		/// <summary>
		/// Cookies are read once, here; the collection does not track later changes Windows makes
		/// for this url.
		/// </summary>
		public InternetCookieCollection(Uri url)
		{
			// First make sure the parameter is not null.
			if( url == null )
				throw new ArgumentNullException( "url", "The url parameter cannot be null." );

			// A failed native read leaves the collection empty rather than failing construction;
			// other exceptions still propagate.
			try
			{
				// Get the internet cookies for the specified url.
				string cookieData = GetCookie( url );

				// Parse the cookie data and fill in the cookie collection.
				ParseCookieData( cookieData );

			}
			catch( Win32Exception )		// NOTE: Don't handle security exception here because we want the .NET framework to police all "InternetGetCookie" requests.
			{
				return;
			}
		}

		/// <summary>
		/// Get the internet cookie for the specified url.
		/// </summary>
		/// <param name="url">a string representing the url to request.</param>
		/// <returns>a string representing the cookie information for the passed in url.</returns>
		private string GetCookie( Uri url )
		{
			// Starting buffer of 1000 characters; a larger cookie string is read again with the
			// size Windows reports.
			int datasize = 1000;

			StringBuilder sb = new StringBuilder( datasize );

			// Calls the Windows InternetGetCookie function to get the 
			// cookie information. 
			if( !SafeNativeMethods.InternetGetCookie( url.ToString(), "", sb, ref datasize ) )
			{
				// Get the last error code and see exactly 
				// what went wrong
				int errCode = Marshal.GetLastWin32Error();

				// Error 122 is ERROR_INSUFFICIENT_BUFFER; datasize now holds the required size.
				if( errCode == 122 )
				{
					sb = new StringBuilder( datasize );
					if( SafeNativeMethods.InternetGetCookie( url.ToString(), "", sb, ref datasize ) )
						return sb.ToString();
					errCode = Marshal.GetLastWin32Error();
				}

				// If the call failed with an invalid parameter error
				// just return an empty string.
				if( errCode == 87 )
				{
					// Error 87 is ERROR_INVALID_PARAMETER, treated as "no cookies" so the
					// collection is simply empty.
					return "";
				}

				// Something else went wrong, Just throw the appropriate
				// Win32 exception.
				throw new Win32Exception( errCode );
			}

			// return the cookie information retrieved from Windows.
			return sb.ToString();
		}

		/// <summary>
		/// Parse a cookie string and fill the cookie collection.
		/// </summary>
		/// <param name="cookieData">a string containing the cookie information.</param>
		private void ParseCookieData( string cookieData )
		{
			// First clear out the current cookie collection if anything exists.
			base.BaseClear();
			
			// Parse the raw cookie stream and fill in the cookie collection.
			string[] splitCookies = cookieData.Split( ';' );
			// Segments without '=' are skipped, and a repeated name adds a second entry under the
			// same key, where the indexer returns the first.
			foreach( string cookie in splitCookies )
			{
				string name  = "";
				string value = "";

				// Cookie's are stored as: 'cookieName=cookieValue;'
				string[] cookieDetails = cookie.Split( "=".ToCharArray(), 2 );
				// Splitting into at most two parts keeps any '=' inside the value, e.g. "a=b=c"
				// gives name "a" and value "b=c".
				if (cookieDetails.Length == 2)
				{
					name = cookieDetails[0];
					value = cookieDetails[1];
					name = name.Trim( "=".ToCharArray() );
					name = name.Trim();
					if( (name != null) && (name.Length > 0) )
					{
						// Create a new Cookie from the name value and pair that was stored.
						Cookie c;
						try
						{
							c = new Cookie( name, value );
						}
						catch( CookieException )
						{
							continue;
						}

						// Add the cookie to the cookie collection
						base.BaseAdd( name, c );
					}
				}
			}
		}

		/// <summary>
		/// Get the cookie with the specified name.
		/// </summary>
		public Cookie this[ string name ]
		{
			get
			{
				// Get the cookie or null if it is not not present in the collection.
				return (Cookie)base.BaseGet( name );
			}
		}

		/// <summary>
		/// Add the specified cookie to the internet cookie collection.
		/// </summary>
		/// <param name="cookie">a Cookie value which is to be added.</param>
		public void Add( Cookie cookie )
		{
			// Windows is updated first, so a failed write throws before the in-memory collection
			// changes.
			if( !SafeNativeMethods.InternetSetCookie( (cookie.Secure ? "https://" : "http://") + cookie.Domain.TrimStart( '.' ) + cookie.Path, cookie.Name, cookie.Value ) )
			{
				// Something went wrong.  Get the last Win32 error code.
				int errCode = Marshal.GetLastWin32Error();

				// Throw the appropriate Win32 exception.
				throw new Win32Exception( errCode );
			}
			// The key is the cookie name only, so cookies with one name but different domains or
			// paths share a key.
			base.BaseAdd( cookie.Name, cookie );
		}
	}
}
