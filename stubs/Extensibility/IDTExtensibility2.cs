// Stand-in for the Extensibility assembly that an Office host hands to COM add-ins: the add-in
// contract IDTExtensibility2 and its two mode enums, nothing else. No registry serves that assembly.
using System;
using System.Runtime.InteropServices;

namespace Extensibility
{
	/// <summary>
	/// How the host started the add-in; handed to OnConnection.
	/// </summary>
	public enum ext_ConnectMode
	{
		ext_cm_AfterStartup = 0,
		ext_cm_Startup = 1,
		ext_cm_External = 2,
		ext_cm_CommandLine = 3,
		ext_cm_Solution = 4,
		ext_cm_UISetup = 5
	}

	/// <summary>
	/// Why the host unloads the add-in; handed to OnDisconnection.
	/// </summary>
	public enum ext_DisconnectMode
	{
		ext_dm_HostShutdown = 0,
		ext_dm_UserClosed = 1,
		ext_dm_UISetupComplete = 2,
		ext_dm_SolutionClosed = 3
	}

	/// <summary>
	/// The calls a host makes on a COM add-in over its life: connect, add-ins list changed,
	/// startup complete, begin shutdown, disconnect.
	/// </summary>
	[ComImport]
	[Guid("B65AD801-ABAF-11D0-BB8B-00A0C90F2744")]
	[InterfaceType(ComInterfaceType.InterfaceIsDual)]
	public interface IDTExtensibility2
	{
		void OnConnection(object Application, ext_ConnectMode ConnectMode, object AddInInst, ref Array custom);
		void OnDisconnection(ext_DisconnectMode RemoveMode, ref Array custom);
		void OnAddInsUpdate(ref Array custom);
		void OnStartupComplete(ref Array custom);
		void OnBeginShutdown(ref Array custom);
	}
}
