using System;
using System.Collections;

namespace RalteRel.ELinkProvider
{
	/// <summary>
	/// Compares cookies by their expiration date.
	/// </summary>
	public class ELinkServerCookieCreateComparer : IComparer
	{
		public ELinkServerCookieCreateComparer()
		{}

		/// <summary>
		/// Compares the expiration dates of the specified cookies.
		/// </summary>
		public int Compare(object o1, object o2)
		{
			if (o1 == null && o2 == null)
				return 0;
			if (o1 == null)
				return 1;
			if (o2 == null)
				return -1;

			ELinkServer srv1 = (ELinkServer) o1;
			ELinkServer srv2 = (ELinkServer) o2;
			return srv1.CookieExpires.CompareTo(srv2.CookieExpires);
		}
	}
}
