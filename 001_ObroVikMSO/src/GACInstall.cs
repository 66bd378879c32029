/*
 * Drives Windows' Fusion assembly cache API through COM interfaces and P/Invoke declared here. It
 * tells whether an assembly is in the global assembly cache, installs or uninstalls it under a
 * file-path install reference naming the add-in, and counts an assembly's install references. Each
 * operation gets a fresh cache object through GetCache. A failing HRESULT from creating objects,
 * installing or uninstalling becomes an exception through Marshal.ThrowExceptionForHR. Install and
 * uninstall both build their reference through GetReference, so removal must be given the same
 * add-in path as installation to name the same reference.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace ObroVik.MSO
{
	/// <summary>
	/// Adds the library to the global assembly cache, and removes it, under a reference to the
	/// add-in that needs it (fusion.dll's assembly cache API).
	/// </summary>
	internal sealed class GACInstall
	{
		private GACInstall() {}

		// FUSION_REFCOUNT_FILEPATH_GUID: the reference is a file path.
		private static readonly Guid FilePathScheme = new Guid("B02F9D65-FB77-4F7A-AFA5-B391309F11C9");

		/// <summary>
		/// A class rather than a struct, so the marshaller passes it to Fusion as a pointer. cbSize
		/// comes from the marshaled layout's own size, and dwFlags and szNonCannonicalData stay at
		/// zero and null.
		/// </summary>
		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
		private class FUSION_INSTALL_REFERENCE
		{
			public int cbSize = Marshal.SizeOf(typeof(FUSION_INSTALL_REFERENCE));
			public int dwFlags = 0;
			public Guid guidScheme;
			public string szIdentifier;
			public string szNonCannonicalData;
		}

		[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
		private struct ASSEMBLY_INFO
		{
			public int cbAssemblyInfo;
			public int dwAssemblyFlags;
			public long uliAssemblySizeInKB;
			public string pszCurrentAssemblyPathBuf;
			public int cchBuf;
		}

		/// <summary>
		/// COM calls these members by position in the native method table, so their order must not
		/// change. PreserveSig keeps each HRESULT as the int return value.
		/// </summary>
		[ComImport, Guid("E707DCDE-D1CD-11D2-BAB9-00C04F8ECEAE"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
		private interface IAssemblyCache
		{
			[PreserveSig] int UninstallAssembly(int flags, [MarshalAs(UnmanagedType.LPWStr)] string assemblyName, FUSION_INSTALL_REFERENCE reference, out int disposition);
			[PreserveSig] int QueryAssemblyInfo(int flags, [MarshalAs(UnmanagedType.LPWStr)] string assemblyName, ref ASSEMBLY_INFO info);
			[PreserveSig] int CreateAssemblyCacheItem(int flags, IntPtr reserved, out object item, [MarshalAs(UnmanagedType.LPWStr)] string assemblyName);
			[PreserveSig] int CreateAssemblyScavenger(out object scavenger);
			[PreserveSig] int InstallAssembly(int flags, [MarshalAs(UnmanagedType.LPWStr)] string manifestPath, FUSION_INSTALL_REFERENCE reference);
		}

		[ComImport, Guid("56B1A988-7C0C-4AA2-8639-C3EB5A90226F"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
		private interface IInstallReferenceEnum
		{
			[PreserveSig] int GetNextInstallReferenceItem(out object item, int flags, IntPtr reserved);
		}

		[DllImport("fusion.dll")]
		private static extern int CreateAssemblyCache(out IAssemblyCache cache, int reserved);
		[DllImport("fusion.dll")]
		private static extern int CreateAssemblyNameObject(out object name, [MarshalAs(UnmanagedType.LPWStr)] string assemblyName, int flags, IntPtr reserved);
		[DllImport("fusion.dll")]
		private static extern int CreateInstallReferenceEnum(out IInstallReferenceEnum refEnum, object assemblyName, int flags, IntPtr reserved);

		private static IAssemblyCache GetCache()
		{
			IAssemblyCache cache;
			Marshal.ThrowExceptionForHR(CreateAssemblyCache(out cache, 0));
			return cache;
		}

		private static FUSION_INSTALL_REFERENCE GetReference(string addinPath)
		{
			FUSION_INSTALL_REFERENCE reference = new FUSION_INSTALL_REFERENCE();
			reference.guidScheme = FilePathScheme;
			reference.szIdentifier = addinPath;
			return reference;
		}

		internal static bool IsInstalled(string assemblyFullName)
		{
			ASSEMBLY_INFO info = new ASSEMBLY_INFO();
			info.cbAssemblyInfo = Marshal.SizeOf(typeof(ASSEMBLY_INFO));
			// Any non-zero HRESULT, failure included, reads as not installed. Only creating the
			// cache can throw here.
			return GetCache().QueryAssemblyInfo(0, assemblyFullName, ref info) == 0;
		}

		internal static void AddAssemblyToCache(string assemblyPath, string addinPath)
		{
			Marshal.ThrowExceptionForHR(GetCache().InstallAssembly(0, assemblyPath, GetReference(addinPath)));
		}

		internal static void RemoveAssemblyFromCache(string assemblyFullName, string addinPath)
		{
			int disposition;
			Marshal.ThrowExceptionForHR(GetCache().UninstallAssembly(0, assemblyFullName, GetReference(addinPath), out disposition));
		}

		internal static int GetReferenceCount(string assemblyFullName)
		{
			object name;
			IInstallReferenceEnum refEnum;
			// Flag 1 asks Fusion to parse assemblyFullName as a full display name.
			Marshal.ThrowExceptionForHR(CreateAssemblyNameObject(out name, assemblyFullName, 1, IntPtr.Zero));
			Marshal.ThrowExceptionForHR(CreateInstallReferenceEnum(out refEnum, name, 0, IntPtr.Zero));
			int count = 0;
			object item;
			// Counts items until the enumerator returns any non-zero code, so an assembly with no
			// install references gives 0.
			while (refEnum.GetNextInstallReferenceItem(out item, 0, IntPtr.Zero) == 0)
				count++;
			return count;
		}
	}
}
