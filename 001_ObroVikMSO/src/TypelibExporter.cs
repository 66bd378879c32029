using System;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	/// <summary>
	/// Exports an assembly's type library next to the assembly (Name.tlb) and returns it, so that
	/// the installer can register it.
	/// </summary>
	internal class TypelibExporter : ITypeLibExporterNotifySink
	{
		private string tlbName = String.Empty;

		[ComImport, Guid("00020406-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
		private interface ICreateTypeLib
		{
			void CreateTypeInfo();
			void SetName();
			void SetVersion();
			void SetGuid();
			void SetDocString();
			void SetHelpFileName();
			void SetHelpContext();
			void SetLcid();
			void SetLibFlags();
			void SaveAllChanges();
		}

		/// <summary>The full path of the last exported type library.</summary>
		internal string TLBName
		{
			get { return tlbName; }
		}

		internal UCOMITypeLib ExportAssembly(Assembly assembly)
		{
			tlbName = Path.ChangeExtension(new Uri(assembly.CodeBase).LocalPath, ".tlb");
			object typeLib = new TypeLibConverter().ConvertAssemblyToTypeLib(assembly, tlbName, TypeLibExporterFlags.None, this);
			((ICreateTypeLib)typeLib).SaveAllChanges();
			return typeLib as UCOMITypeLib;
		}

		void ITypeLibExporterNotifySink.ReportEvent(ExporterEventKind eventKind, int eventCode, string eventMsg) {}

		object ITypeLibExporterNotifySink.ResolveRef(Assembly assembly)
		{
			return new TypelibExporter().ExportAssembly(assembly);
		}
	}
}
