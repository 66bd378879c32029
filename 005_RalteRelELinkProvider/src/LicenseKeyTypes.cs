using System.ComponentModel;
using System.Resources;
using System.Security.Cryptography;
using RalteRel.Shared;

namespace RalteRel.ELinkProvider
{
	/// <summary>
	/// Specifies the types of licenses eLink Suite supports.
	/// </summary>
	internal class LicenseKeyTypes
	{
		private LicenseKeyTypes()
		{}

		#region Variable License Keys (affected by number of licensed users/servers)
		/// <summary>
		/// Specifies that the license key contains an alias license key.
		/// </summary>
		public static string Alias = "87328D8C53914a4fBA9183E2309398AC";

		/// <summary>
		/// Specifies that the license key contains an unlimited number of "Alias" licenses.
		/// </summary>
		public static string UnlimitedAliases = "6952BF306BCD45f480B42EC71E78C223";

		/// <summary>
		/// Specifies a run-time user key license.
		/// </summary>
		public static string User = "461A719BB0444a9fBAC499ADC584DFE0";

		/// <summary>
		/// Specifies a run-time server license.
		/// </summary>
		public static string Server = "4EB216E5BEE747f98DB891187ED0E700";

		/// <summary>
		/// Specifies that the license key contains an unlimited number of "Server" licenses.
		/// </summary>
		public static string UnlimitedServers = "F3F55647F9484b5c956320D631413BE9";

		/// <summary>
		/// Specifies that the license key is a Trial license.
		/// </summary>
		public static string Trial = "7B693066E70A4305B4728A2AFA09CA54";
		#endregion

		#region Fixed License Keys (including application types; does not affect user credentials)
		/// <summary>
		/// Specifies that the license key is licensed for all host applications.
		/// </summary>
		public static string AllHostApplications = "FC1F3701871D4386B3A2D366CCC4C5E7";

		/// <summary>
		/// Specifies the types of host applicaitons license keys act on.
		/// </summary>
		public static string HostApplicationType = "DF67E65431DC4b65B9EE7135512C21C9";
		#endregion
	}
}
