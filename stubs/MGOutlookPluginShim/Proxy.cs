// Stand-in for the 002 add-in's COM shim (ProgID MGOutlookPluginShim.Proxy, which 002's module
// names as its ShimProgID), a native DLL that cannot be had here. Like the shim, it is the COM
// class that Outlook creates for the add-in: it creates 002's add-in module and hands it every
// IDTExtensibility2 call.
using System;
using System.Runtime.InteropServices;
using Extensibility;

namespace MGOutlookPluginShim
{
	[ComVisible(true), ProgId("MGOutlookPluginShim.Proxy"), Guid("5C6B2A4E-2F0D-4C55-9E43-1B8F6A0D7C21")]
	public class Proxy : IDTExtensibility2
	{
		readonly IDTExtensibility2 addin = new MGOutlookPlugin.AddinModule();

		public void OnConnection(object Application, ext_ConnectMode ConnectMode, object AddInInst, ref Array custom)
		{
			addin.OnConnection(Application, ConnectMode, AddInInst, ref custom);
		}

		public void OnDisconnection(ext_DisconnectMode RemoveMode, ref Array custom)
		{
			addin.OnDisconnection(RemoveMode, ref custom);
		}

		public void OnAddInsUpdate(ref Array custom)
		{
			addin.OnAddInsUpdate(ref custom);
		}

		public void OnStartupComplete(ref Array custom)
		{
			addin.OnStartupComplete(ref custom);
		}

		public void OnBeginShutdown(ref Array custom)
		{
			addin.OnBeginShutdown(ref custom);
		}
	}
}
