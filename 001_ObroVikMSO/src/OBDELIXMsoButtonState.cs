using System;

namespace ObroVik.MSO
{
	/// <summary>Office's MsoButtonState values, under both spellings the callers use.</summary>
	public enum OBDELIXMsoButtonState
	{
		obdelixMsoButtonUp = 0, obdelixMsoButtonDown = -1, obdelixMsoButtonMixed = 2,
		msoButtonUp = 0, msoButtonDown = -1, msoButtonMixed = 2
	}
}
