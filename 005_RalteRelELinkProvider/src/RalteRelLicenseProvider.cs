using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.IO;
using System.Resources;
using System.Security.Cryptography;
using System.Text;
using RalteRel.Shared;

namespace RalteRel.ELinkProvider
{
	/// <summary>
	/// Provides a mechanism for RalteRel.NET components to correctly acquire a 
	/// design-time or run-time license to the provided component.
	/// </summary>
	internal class RalteRelLicenseProvider : LicFileLicenseProvider
	{
		private class KeyTypes
		{
			private KeyTypes()
			{}
			public static string Developer = "907CBC07F1804e67BFF2E3B08BBE576F";
			public static string Runtime = "0DD912A98007486a96A0B432B5021BD2";
		}

		/// <summary>
		/// Initializes a new instance of the RalteRelLicenseProvider class.
		/// </summary>
		public RalteRelLicenseProvider()
		{
		}

		/// <summary>
		/// Gets the license information for the desired type.
		/// </summary>
		/// <param name="context">Context of the license request.</param>
		/// <param name="type">The Type of component for which the license is 
		/// requested.</param>
		/// <param name="instance">An instance of the component or another 
		/// object requesting the license.</param>
		/// <param name="allowExceptions">true to throw a 
		/// LicenseException if the component is not properly licensed.</param>
		/// <returns>A RalteRel.Shared.LicenseProvider.RalteRelLicense object, 
		/// which specifies the license for the licensed version of the component.
		/// </returns>
		public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
		{
			if (!(instance is ILicensableObject))
				throw new LicenseException(type, instance, "Component is not licensable.");

			// Get the license
			ILicensableObject _lic = (ILicensableObject) instance;
			License license = MyGetLicense(context, type, instance, allowExceptions);

			// Take a look at the key and see if it applies
			if (license != null)
			{
				string licenseKey = license.LicenseKey;

				if (context.UsageMode == LicenseUsageMode.Designtime)
				{
					if (!HasLicenseKey(_lic, licenseKey, KeyTypes.Developer, Environment.MachineName))
						throw new LicenseException(type, instance, "Component does not have a valid design-time license.");
				}
				else
				{
					bool hasRuntimeLicense = HasLicenseKey(_lic, licenseKey, KeyTypes.Runtime, "");
					bool hasDevLicense = HasLicenseKey(_lic, licenseKey, KeyTypes.Developer, Environment.MachineName);

					if (!hasRuntimeLicense && !hasDevLicense)
						throw new LicenseException(type, instance, "Component does not have a valid run-time license.");
				}
			}

			return license;
		}

		/// <summary>
		/// Does the actual work for GetLicense. Attempts to find and load a license
		/// key for the given type.
		/// </summary>
		public License MyGetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
		{
			RalteRelLicense _license = null;

			// If we have a context, see if we can find a saved license
			// key for this type there
			if (context != null)
			{
				if (context.UsageMode == LicenseUsageMode.Runtime)
				{
					string key = null;
					if (key != null && IsKeyValid(key, type))
						_license = new RalteRelLicense(key);
				}

				// If we got a license, return it -- this takes 
				// precedence over everything else
				if (_license != null)
					return _license;

				// Resolve the calling assembly
				string assemblyPath = null;
				if (context != null)
				{
					ITypeResolutionService extenderTypeResData = (ITypeResolutionService)context.GetService(typeof(ITypeResolutionService));
					if (extenderTypeResData != null)
						assemblyPath = extenderTypeResData.GetPathOfAssembly(type.Assembly.GetName());
				}

				// Something weird, revert to old behaviour
				if (assemblyPath == null)
					assemblyPath = type.Module.FullyQualifiedName;

				// Didn't get a license, so try to find the LIC file in the
				// assembly path
				string directory  = Path.GetDirectoryName(assemblyPath);
				string licenseFile = directory + @"\" + type.FullName + ".lic";
				
				// Try the code base source, if this is being run from a remote resource
				if (!File.Exists(licenseFile))
				{
					Uri _cbUri = new Uri(type.Module.Assembly.CodeBase);
					directory = Path.GetDirectoryName(_cbUri.LocalPath);
					licenseFile = directory + @"\" + type.FullName + ".lic";
				}

				if (File.Exists(licenseFile))
				{
					// Read in the license file
					Stream fs = new FileStream(licenseFile, FileMode.OpenOrCreate, FileAccess.Read, FileShare.Read);
					StreamReader r = new StreamReader(fs);

					string key = "";
					string line = null;

					while((line = r.ReadLine()) != null)
						if (!line.StartsWith("#"))
							key = key + line + "\n";

					r.Close();

					// Make sure the license is valid and return the 
					// RalteRelLicense instance
					if (IsKeyValid(key, type))
						_license = new RalteRelLicense(key);
				}

				// If we found a license, cache it in the context
				if (_license != null)
					context.SetSavedLicenseKey(type, _license.LicenseKey);
			}
			
			return _license;
		}

		/// <summary>
		/// Checks to see if the specified license key is valid.
		/// </summary>
		/// <param name="obj">The RalteRel object containing a component code.</param>
		/// <param name="licenseKey">The license key to check.</param>
		/// <param name="licenseType">A license type (e.g. Alias).</param>
		/// <param name="variableData">Optional variable data (e.g. username).</param>
		public static bool HasLicenseKey(ILicensableObject obj, string licenseKey, string licenseType, string variableData)
		{
			// Clean up the variable data.
			variableData = variableData.Trim().ToUpper();

			// Encrypt our license type.
			byte[] ckey = Encoding.UTF8.GetBytes(obj.ComponentCode);
			HMACSHA1 licCrypt = new HMACSHA1(ckey);

			// Either the license type or the variable data should be encrypted using the
			// key value (the user-specific value) of the license (e.g. email address).
			string licenseTypeHash = Convert.ToBase64String(licCrypt.ComputeHash(Encoding.UTF8.GetBytes(licenseType)));
			string variableDataHash = Convert.ToBase64String(licCrypt.ComputeHash(Encoding.UTF8.GetBytes(variableData)));

			return LicenseKeyContains(licenseKey, licenseTypeHash, variableDataHash);
		}

		/// <summary>
		/// Gets whether a license file contains the requested visitor license key.
		/// </summary>
		/// <param name="licenseKey">The license key.</param>
		/// <param name="licenseTypeHash">The license type hash.</param>
		/// <param name="variableDataHash">The variable data hash.</param>
		private static bool LicenseKeyContains(string licenseKey, string licenseTypeHash, string variableDataHash)
		{
			string[] lines = licenseKey.Split("\n".ToCharArray());
			string[] fields;
			string hash;
			string data;

			foreach (string s in lines)
			{
				fields = s.Split(",".ToCharArray());
				if (fields.Length == 2)
				{
					hash = fields[0];
					data = fields[1];

					if (hash.Equals(licenseTypeHash) && data.Equals(variableDataHash))
						return true;
				}
			}

			return false;
		}

		/// <summary>
		/// Checks to see if the license is valid.
		/// </summary>
		protected override bool IsKeyValid(string key, Type type)
		{
			return true;
		}

		/// <summary>
		/// The real RalteRel.Shared license.
		/// </summary>
		internal class RalteRelLicense : License
		{
			private string _key;
			
			public RalteRelLicense(string licenseKey)
			{ _key = licenseKey; }

			/// <summary>
			/// The key requested.
			/// </summary>
			public override string LicenseKey
			{ get { return _key; } }

			public override void Dispose()
			{

			}
		}
	}
}
