using System;

namespace ObroVik.MSO
{
	/// <summary>
	/// The Office applications an add-in supports, one flag each. The hosts are declared in the
	/// order of the Consts host tables: a host's position among the fields is its index there
	/// (Globals.IndexOfApp, OBDELIXAddinModule.SetHostApplication), so ohaNone and ohaUnknown come last.
	/// </summary>
	[Flags]
	public enum OBDELIXOfficeHostApp
	{
		ohaExcel = 1,
		ohaWord = 2,
		ohaOutlook = 4,
		ohaPowerPoint = 8,
		ohaAccess = 16,
		ohaProject = 32,
		ohaFrontPage = 64,
		ohaMapPoint = 128,
		ohaVisio = 256,
		ohaPublisher = 512,
		ohaInfoPath = 1024,
		ohaNone = 0,
		ohaUnknown = 0
	}
}
