using System;

namespace ObroVik.MSO
{
	/// <summary>Office's MsoBarPosition values, under both spellings the callers use.</summary>
	public enum OBDELIXMsoBarPosition
	{
		obdelixMsoBarLeft = 0, obdelixMsoBarTop = 1, obdelixMsoBarRight = 2, obdelixMsoBarBottom = 3,
		obdelixMsoBarFloating = 4, obdelixMsoBarPopup = 5, obdelixMsoBarMenuBar = 6,
		msoBarLeft = 0, msoBarTop = 1, msoBarRight = 2, msoBarBottom = 3,
		msoBarFloating = 4, msoBarPopup = 5, msoBarMenuBar = 6
	}
}
