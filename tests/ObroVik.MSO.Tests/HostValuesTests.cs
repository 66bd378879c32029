using System;
using System.Runtime.InteropServices;
using Extensibility;
using ObroVik.MSO;
using Xunit;

namespace ObroVik.MSO.Tests
{
	/// <summary>
	/// Values that the framework hands to its host, or takes from it, unchanged: they must be the
	/// host's own.
	/// </summary>
	public class HostValuesTests
	{
		[Fact]
		public void CVErrGivesExcelsCellErrors()
		{
			OBDELIXExcelAddinModule module = new OBDELIXExcelAddinModule();
			// Excel reads a cell error as 0x800A0000 plus its error number.
			Assert.Equal(unchecked((int)0x800A07D0), ((ErrorWrapper)module.CVErr(ADXxlCVError.xlErrNull)).ErrorCode);
			Assert.Equal(unchecked((int)0x800A07D7), ((ErrorWrapper)module.CVErr(ADXxlCVError.xlErrDiv0)).ErrorCode);
			Assert.Equal(unchecked((int)0x800A07DF), ((ErrorWrapper)module.CVErr(ADXxlCVError.xlErrValue)).ErrorCode);
			Assert.Equal(unchecked((int)0x800A07E7), ((ErrorWrapper)module.CVErr(ADXxlCVError.xlErrRef)).ErrorCode);
			Assert.Equal(unchecked((int)0x800A07ED), ((ErrorWrapper)module.CVErr(ADXxlCVError.xlErrName)).ErrorCode);
			Assert.Equal(unchecked((int)0x800A07F4), ((ErrorWrapper)module.CVErr(ADXxlCVError.xlErrNum)).ErrorCode);
			Assert.Equal(unchecked((int)0x800A07FA), ((ErrorWrapper)module.CVErr(ADXxlCVError.xlErrNA)).ErrorCode);
		}

		[Fact]
		public void ControlTypesAndModesAreTheHostsNumbers()
		{
			// CommandBarControls.Add and FindControl get these as they stand.
			Assert.Equal(0, (int)MsoControlType.msoControlCustom);
			Assert.Equal(1, (int)MsoControlType.msoControlButton);
			Assert.Equal(2, (int)MsoControlType.msoControlEdit);
			Assert.Equal(3, (int)MsoControlType.msoControlDropdown);
			Assert.Equal(4, (int)MsoControlType.msoControlComboBox);
			Assert.Equal(10, (int)MsoControlType.msoControlPopup);
			// Word's OrganizerCopy/OrganizerDelete take 2 for command bars.
			Assert.Equal(2, (int)MsoOrganizerObject.msoOrganizerObjectCommandBars);
			// The modules cast the host's connect and disconnect modes to their own.
			Assert.Equal((int)ext_ConnectMode.ext_cm_AfterStartup, (int)OBDELIXConnectMode.obdelix_cm_AfterStartup);
			Assert.Equal((int)ext_ConnectMode.ext_cm_Startup, (int)OBDELIXConnectMode.obdelix_cm_Startup);
			Assert.Equal((int)ext_ConnectMode.ext_cm_External, (int)OBDELIXConnectMode.obdelix_cm_External);
			Assert.Equal((int)ext_ConnectMode.ext_cm_CommandLine, (int)OBDELIXConnectMode.obdelix_cm_CommandLine);
			Assert.Equal((int)ext_DisconnectMode.ext_dm_HostShutdown, (int)OBDELIXDisconnectMode.obdelix_dm_HostShutdown);
			Assert.Equal((int)ext_DisconnectMode.ext_dm_UserClosed, (int)OBDELIXDisconnectMode.obdelix_dm_UserClosed);
		}
	}
}
