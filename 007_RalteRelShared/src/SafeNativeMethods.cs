using System.Runtime.InteropServices;
using System.Text;

namespace RalteRel.Shared
{
	/// <summary>
	/// Holds the wininet imports; SetLastError is needed so Marshal.GetLastWin32Error reports the
	/// failure cause after a false return.
	/// </summary>
	internal class SafeNativeMethods
	{
		/// <summary>
		/// Get the cookie information from Windows for the Passed in
		/// url.
		/// </summary>
		/// <param name="lpszUrlName">the url to get the cookie from.</param>
		/// <param name="lpszCookieName">optional name of the cookie to get.</param>
		/// <param name="lpszCookieData">The packed cookie string terminated by a double null ('\0' '\0').</param>
		/// <param name="lpdwSize">Pointer to DWORD that contains the size of cookie data buffer</param>
		/// <returns>true if the call succeeds.  false if the call fails.</returns>
		[
		DllImport( "wininet.dll", CharSet=CharSet.Auto, SetLastError=true )
		]
		internal static extern bool InternetGetCookie( string lpszUrlName, string lpszCookieName, StringBuilder lpszCookieData, ref int lpdwSize );

		/// <summary>
		/// Sets a cookie for the specified url.
		/// </summary>
		/// <param name="lpszUrlName">url to save the cookie for.</param>
		/// <param name="lpszCookieName">Name of the cookie to set.</param>
		/// <param name="lpszCookieData">the cookie data to save.</param>
		/// <returns>true if the call succeeds. false if the call failes.</returns>
		[
		DllImport( "wininet.dll", CharSet=CharSet.Auto, SetLastError=true )
		]
		internal static extern bool InternetSetCookie( string lpszUrlName, string lpszCookieName, string lpszCookieData);


		#region Constructors

		/// <summary>
		/// Only static externs live here, so no instance is ever needed.
		/// </summary>
		private SafeNativeMethods()
		{
		}

		#endregion
	}
}
