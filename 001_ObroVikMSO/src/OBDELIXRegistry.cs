using System;
using Microsoft.Win32;

namespace ObroVik.MSO
{
	/// <summary>
	/// A registry key that may be absent: CurrentKey is null when a key could not be opened or
	/// created, so callers test it instead of catching. The static roots stand for the hives and
	/// are never closed.
	/// </summary>
	internal class OBDELIXRegistry : IDisposable
	{
		private RegistryKey currentKey;
		private bool isRoot;

		internal static readonly OBDELIXRegistry CurrentUser = new OBDELIXRegistry(Registry.CurrentUser, true);
		internal static readonly OBDELIXRegistry LocalMachine = new OBDELIXRegistry(Registry.LocalMachine, true);
		internal static readonly OBDELIXRegistry ClassesRoot = new OBDELIXRegistry(Registry.ClassesRoot, true);

		private OBDELIXRegistry(RegistryKey key, bool isRoot)
		{
			this.currentKey = key;
			this.isRoot = isRoot;
		}

		internal RegistryKey CurrentKey
		{
			get { return currentKey; }
		}

		internal OBDELIXRegistry OpenKey(string name, bool writable)
		{
			return OpenSubKey(this, name, writable);
		}

		internal OBDELIXRegistry CreateKey(string name)
		{
			return CreateSubKey(this, name);
		}

		internal static OBDELIXRegistry OpenSubKey(OBDELIXRegistry parent, string name, bool writable)
		{
			RegistryKey key = null;
			try
			{
				if (parent != null && parent.currentKey != null)
					key = parent.currentKey.OpenSubKey(name, writable);
			}
			catch { }
			return new OBDELIXRegistry(key, false);
		}

		internal static OBDELIXRegistry CreateSubKey(OBDELIXRegistry parent, string name)
		{
			RegistryKey key = null;
			try
			{
				if (parent != null && parent.currentKey != null)
					key = parent.currentKey.CreateSubKey(name);
			}
			catch { }
			return new OBDELIXRegistry(key, false);
		}

		public void Dispose()
		{
			if (!isRoot && currentKey != null)
				currentKey.Close();
			currentKey = null;
		}
	}
}
