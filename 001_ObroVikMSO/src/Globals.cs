using System;
using System.Globalization;
using System.Reflection;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	/// <summary>
	/// Helpers shared by the whole library: string comparison that ignores case and culture, the
	/// host tables' index of an OBDELIXOfficeHostApp value, host detection and COM release.
	/// </summary>
	public sealed class Globals
	{
		private Globals() {}

		/// <summary>
		/// Set by the setup when the user cancels it; the install step then stops with a message.
		/// </summary>
		internal static bool AddinInstallationCanceled = false;

		internal static bool CompareOBDELIXStrings(string s1, string s2)
		{
			return String.Compare(s1, s2, true, CultureInfo.InvariantCulture) == 0;
		}

		internal static int IndexOfOBDELIXString(string source, string value)
		{
			if (source == null || value == null) return -1;
			return CultureInfo.InvariantCulture.CompareInfo.IndexOf(source, value, CompareOptions.IgnoreCase);
		}

		internal static string ToUpperOBDELIXString(string s)
		{
			return s == null ? null : s.ToUpper(CultureInfo.InvariantCulture);
		}

		/// <summary>
		/// Releases a COM object; any other object, and null, is left alone.
		/// </summary>
		public static int ReleaseComObject(object o)
		{
			if (o != null && Marshal.IsComObject(o))
				return Marshal.ReleaseComObject(o);
			return 0;
		}

		/// <summary>
		/// The position of the host among OBDELIXOfficeHostApp's fields, which is its index in
		/// the Consts host tables.
		/// </summary>
		internal static int IndexOfApp(OBDELIXOfficeHostApp app)
		{
			FieldInfo[] fields = typeof(OBDELIXOfficeHostApp).GetFields(BindingFlags.Public | BindingFlags.Static);
			for (int i = 0; i < fields.Length; i++)
				if ((OBDELIXOfficeHostApp)fields[i].GetValue(null) == app)
					return i;
			return -1;
		}

		/// <summary>
		/// An add-in's key under the host's add-in keys: Software\Microsoft\Office\{host}\AddIns\{ProgID};
		/// MapPoint and Visio keep theirs directly under Software\Microsoft\{host}\AddIns\{ProgID}.
		/// A value that is not a single host gives an empty string.
		/// </summary>
		internal static string GetRegKey(OBDELIXOfficeHostApp host, string pID)
		{
			int index = IndexOfApp(host);
			if (index < 0 || index >= Consts.obdelixOfficeAppKeys.Length)
				return String.Empty;
			if (host == OBDELIXOfficeHostApp.ohaMapPoint || host == OBDELIXOfficeHostApp.ohaVisio)
				return String.Format(@"Software\Microsoft\{0}\AddIns\{1}", Consts.obdelixOfficeAppKeys[index], pID);
			return String.Format(@"Software\Microsoft\Office\{0}\AddIns\{1}", Consts.obdelixOfficeAppKeys[index], pID);
		}

		/// <summary>
		/// A host counts as installed when its application ProgID is registered.
		/// </summary>
		internal static bool IsHostAppInstalled(OBDELIXOfficeHostApp app)
		{
			int i = IndexOfApp(app);
			if (i < 0 || i >= Consts.obdelixOfficeProgIDs.Length) return false;
			using (OBDELIXRegistry key = OBDELIXRegistry.ClassesRoot.OpenKey(Consts.obdelixOfficeProgIDs[i], false))
				return key.CurrentKey != null;
		}

		/// <summary>
		/// Looks up the local server of a host's CLSID; exePath gets its path without arguments
		/// or quotes.
		/// </summary>
		internal static bool IsHostInstalled(string clsid, ref string exePath)
		{
			using (OBDELIXRegistry key = OBDELIXRegistry.ClassesRoot.OpenKey("CLSID\\" + clsid + "\\LocalServer32", false))
			{
				if (key.CurrentKey == null) return false;
				string path = Convert.ToString(key.CurrentKey.GetValue(String.Empty, String.Empty)).Trim();
				if (path.StartsWith("\""))
					path = path.Substring(1, Math.Max(path.IndexOf('"', 1) - 1, 0));
				else if (path.IndexOf(' ') > 0)
					path = path.Substring(0, path.IndexOf(' '));
				exePath = path;
				return path != String.Empty;
			}
		}
	}
}
