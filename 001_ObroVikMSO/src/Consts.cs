using System;

namespace ObroVik.MSO
{
	/// <summary>
	/// Constant tables of the library. The host tables are indexed by the position of a host in
	/// OBDELIXOfficeHostApp (Globals.IndexOfApp), so they list the hosts in the enum's order.
	/// </summary>
	internal sealed class Consts
	{
		private Consts() {}

		internal static readonly string[] obdelixOfficeAppNames = new string[] {
			"Microsoft Excel", "Microsoft Word", "Microsoft Outlook", "Microsoft PowerPoint",
			"Microsoft Access", "Microsoft Project", "Microsoft FrontPage", "Microsoft MapPoint",
			"Microsoft Visio", "Microsoft Publisher", "Microsoft InfoPath" };

		/// <summary>The hosts' registry keys: Software\Microsoft\Office\{key}\AddIns.</summary>
		internal static readonly string[] obdelixOfficeAppKeys = new string[] {
			"Excel", "Word", "Outlook", "PowerPoint",
			"Access", "MS Project", "FrontPage", "MapPoint",
			"Visio", "Publisher", "InfoPath" };

		internal static readonly string[] obdelixOfficeProgIDs = new string[] {
			"Excel.Application", "Word.Application", "Outlook.Application", "PowerPoint.Application",
			"Access.Application", "MSProject.Application", "FrontPage.Application", "MapPoint.Application",
			"Visio.Application", "Publisher.Application", "InfoPath.Application" };

		/// <summary>Values of the OBDELIXStartMode registry value, in OBDELIXStartMode order.</summary>
		internal static readonly string[] obdelixStartModeNames = new string[] { "FIRSTSTART", "STARTUP", "EXTERNAL" };

		/// <summary>Connection points the module offers to other add-ins.</summary>
		internal static readonly Guid OBDELIXOfficeToolsID = new Guid("B4F1F5A2-63D8-4C47-9E4B-3A1E1F0C7D21");
		internal static readonly Guid OBDELIXExtensionsID = new Guid("6C2E8B10-41F7-4E35-A0D4-8B5C2D9E3F64");

		internal const int VK_LSHIFT = 0xA0;
		internal const int VK_RSHIFT = 0xA1;
		internal const int VK_LCONTROL = 0xA2;
		internal const int VK_RCONTROL = 0xA3;
		internal const int VK_LMENU = 0xA4;
		internal const int VK_RMENU = 0xA5;
	}
}
