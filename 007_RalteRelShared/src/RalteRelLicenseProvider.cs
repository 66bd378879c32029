using System;
using System.IO;
using System.IO.Compression;
using System.Reflection;
using System.Security.Cryptography;
using System.Security.Permissions;
using System.Text;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace RalteRel.Shared
{
	public class RalteRelLicenseProvider: LicFileLicenseProvider {

		public RalteRelLicenseProvider() : base() {
		}

		#region Overrides

		public override License GetLicense(LicenseContext context, 
                                     Type type, object instance, 
                                     bool allowExceptions) {
			// Only components exposing a ComponentCode can be checked, because that code is the
			// HMAC key.
			if (! (instance is ILicensableObject) ) throw new LicenseException(type, instance, "Component is not licensable.");
			ILicensableObject c = (ILicensableObject) instance;
			License lic = MyGetLicense(context, type, instance, allowExceptions);
			if (lic != null) {
				string licenseKey = lic.LicenseKey;
				// Design time requires a developer key bound to this machine's name.
				if (context.UsageMode == LicenseUsageMode.Designtime) {
					if ( !RalteRelLicenseProvider.HasLicenseKey(c, licenseKey, KeyTypes.Developer, System.Environment.MachineName) )
						throw new LicenseException(type, instance, "Component does not have a valid design-time license.");
				}
				else if (context.UsageMode == LicenseUsageMode.Runtime) {
					// At run time either a machine-independent runtime key or a developer key for
					// this machine is enough.
					if ( (! RalteRelLicenseProvider.HasLicenseKey(c, licenseKey, KeyTypes.Runtime, "")) &&
						 (! RalteRelLicenseProvider.HasLicenseKey(c, licenseKey, KeyTypes.Developer, System.Environment.MachineName) ) )
						 throw new LicenseException(type, instance, "Component does not have a valid run-time license.");

				}
			}
			// A null license is returned without throwing, whatever allowExceptions says.
			return lic;
		}

		public License MyGetLicense(LicenseContext context, 
                                   Type type, object instance, 
                                   Boolean allowExceptions) {

			RalteRelLicense lic = null;
			if (context != null) {
				// Check to see if context supports a type resolution service and
				// if it does, try to get an assembly from the assembly name.
				string licFileName = null;
				if (context != null) {
					ITypeResolutionService trs = (ITypeResolutionService)
						context.GetService(typeof(ITypeResolutionService));
					// When the design environment can resolve the assembly path, the .lic file is
					// looked for beside that path first.
					if (trs != null) licFileName =
										 trs.GetPathOfAssembly(type.Assembly.GetName());
				}
 
				// This context didn't have the method, context didn't define an
				// assembly with this type name, or assembly module was a dynamic
				// assembly, there's no place to cache, so use the standard license file
				if (licFileName == null) licFileName = type.Module.FullyQualifiedName;
				String dirName = Path.GetDirectoryName(licFileName);
				String fileName = type.FullName + ".lic";
				string licenseFile = dirName + "\\" + fileName;
				//Try to get the path the assembly was originally loaded from..
				if (!File.Exists(licenseFile)) {
					// Fallback to the CodeBase, which is a file url, so it is turned back into a
					// local path just below.
					licFileName = type.Assembly.CodeBase;
					dirName = Path.GetDirectoryName(licFileName);
					fileName = type.FullName + ".lic";
					licenseFile = dirName + "\\" + fileName;
					Uri tmpUri = new Uri(licenseFile); //CodeBase is a url - convert to a local file path
					licenseFile = tmpUri.LocalPath;
				}
				if (File.Exists(licenseFile)) {
					//If the type is licensed, read key from the file.
					//If file is damaged, can't decrypt, or for any other reason
					//so that exception is generated, let it propogate and stop.

					Stream fs = new FileStream(licenseFile, FileMode.Open, FileAccess.Read, FileShare.Read);
					StreamReader sw = new StreamReader(fs);
					string licKey = "";
					string lineRead = null;
					while( (lineRead = sw.ReadLine()) != null) {
						// Lines starting with '#' are comments; each kept line ends in "\n",
						// matching the split in LicenseKeyContains.
						if (! lineRead.StartsWith("#") ) licKey = licKey + lineRead + "\n";
					}
					sw.Close();
					if (IsKeyValid(licKey, type)) lic = new RalteRelLicense(licKey);
				}
				// The key is saved in the context so it can be embedded for later run-time use.
				if (lic != null) context.SetSavedLicenseKey(type, lic.LicenseKey);
			}
			return lic;

		}

		#endregion

		#region Static Methods

		public static bool HasLicenseKey(ILicensableObject obj, string licenseKey, string licenseType, string variableData) {
			// Machine names are trimmed and upper-cased so case differences don't change the hash.
			string prepVarData = variableData.Trim().ToUpper();
			Byte[] licenseCodeBytes = System.Text.Encoding.UTF8.GetBytes(obj.ComponentCode);
			// Both hashes are keyed with the component's code, so a key line matches only the
			// component it was made for.
			HMACSHA1 hmacsha1 = new HMACSHA1(licenseCodeBytes);
			Byte[] licenseTypeBytes = System.Text.Encoding.UTF8.GetBytes(licenseType);
			Byte[] variableDataBytes = System.Text.Encoding.UTF8.GetBytes(prepVarData);
			string licenseTypeHash = System.Convert.ToBase64String( hmacsha1.ComputeHash(licenseTypeBytes) );
			string variableDataHash = System.Convert.ToBase64String( hmacsha1.ComputeHash(variableDataBytes) );

			// A key is valid if any line holds "typeHash,dataHash" with both Base64 HMAC-SHA1
			// values matching.
			return LicenseKeyContains(licenseKey, licenseTypeHash, variableDataHash);

		}

		private static bool LicenseKeyContains(string licenseKey, string licenseTypeHash, string variableDataHash) {
			foreach (string s in licenseKey.Split('\n')) {
				string[] keys = s.Split(',');
				// Lines that don't split into exactly two comma parts, including the empty last
				// line, are ignored.
				if (keys.Length == 2) {
					string licType = keys[0];
					string varData = keys[1];
					if (licType.Equals(licenseTypeHash) && varData.Equals(variableDataHash)) {
						return true;
					}
				}
			}
			return false;
		}

		#endregion

		#region Private Classes and Interfaces

		/// <summary>
		/// These strings are hashed as the licence-type part of each key line.
		/// </summary>
		private class KeyTypes {
			// constructors
			private KeyTypes() {}

			// public members
			public static string Developer = "907CBC07F1804e67BFF2E3B08BBE576F";
			public static string Runtime = "0DD912A98007486a96A0B432B5021BD2";
		}

		internal class RalteRelLicense: License {
			// constructors
			public RalteRelLicense(string licenseKey) {
				// The key is the filtered file text, one "typeHash,dataHash" line per entry.
				_key = licenseKey;
			}

			// properties
			public override string LicenseKey {
				get {
					return _key;
				}
			}

			// methods
			public override void Dispose() {
			}

			// private members
			private string _key;
		}

		#endregion

		protected override bool IsKeyValid(string key, Type type) {
			return true;
		}

	}

	public interface ILicensableObject
	{
		/// <summary>
		/// UTF-8 bytes of this value are the HMAC key used for all licence checks.
		/// </summary>
		string ComponentCode {get;}
	}
}
