using System;
using Microsoft.Win32;

namespace RalteRel.Shared
{
	/// <summary>
	/// Stores per-user settings in the registry.
	/// </summary>
	public class SettingsManager
	{
		/// <summary>
		/// Every setting lives under this path in HKEY_CURRENT_USER, followed by the namespace
		/// given to the constructor.
		/// </summary>
		private const string BASE_KEY = "Software\\RalteRel Software\\";

		private string _ns;

		/// <summary>
		/// Creates a new instance of the SettingsManager class.
		/// </summary>
		/// <param name="ns">The namespace the settings are stored under.</param>
		public SettingsManager(string ns) {
			// Validate the parameter.
			if( ns == null )
				throw new ArgumentNullException( "ns", "The ns parameter cannot be null." );
			// An empty namespace is rejected as well, with the same exception type as null.
			if( ns.Length == 0 )
				throw new ArgumentNullException( "ns", "The ns parameter cannot be empty." );

			// All is well so set the namespace.
			_ns = ns;
		}

		public void SetProperty( string name, string value ) {
			// The whole path, including namespace and name, is passed as a value name on the HKCU
			// root, so no subkey is created.
			Registry.CurrentUser.SetValue( BASE_KEY + _ns + "\\" + name, value );
		}

		public string GetProperty( string name, string defaultValue ) {
			// ToString is applied to the result, so a null defaultValue with no stored value
			// throws NullReferenceException.
			return Registry.CurrentUser.GetValue( BASE_KEY + _ns + "\\" + name, defaultValue ).ToString();
		}

		public void DeleteProperty( string name ) {
			// Passing true makes a missing value throw ArgumentException instead of being ignored.
			Registry.CurrentUser.DeleteValue( BASE_KEY + _ns + "\\" + name, true );
		}
	}
}
