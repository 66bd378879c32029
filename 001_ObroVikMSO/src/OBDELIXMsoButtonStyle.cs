/*
 * Each style appears twice, once with an obdelix prefix and once with an mso prefix, under the
 * same number, so either spelling gives the same value.
 */
using System;

namespace ObroVik.MSO
{
	/// <summary>Office's MsoButtonStyle values, under both spellings the callers use.</summary>
	public enum OBDELIXMsoButtonStyle
	{
		obdelixMsoButtonAutomatic = 0, obdelixMsoButtonIcon = 1, obdelixMsoButtonCaption = 2,
		obdelixMsoButtonIconAndCaption = 3, obdelixMsoButtonIconAndWrapCaption = 7,
		obdelixMsoButtonIconAndCaptionBelow = 11, obdelixMsoButtonWrapCaption = 14,
		obdelixMsoButtonIconAndWrapCaptionBelow = 15,
		/// <summary>
		/// Because the two sets share numbers, turning a value back into a name may give either
		/// spelling.
		/// </summary>
		msoButtonAutomatic = 0, msoButtonIcon = 1, msoButtonCaption = 2,
		msoButtonIconAndCaption = 3, msoButtonIconAndWrapCaption = 7,
		msoButtonIconAndCaptionBelow = 11, msoButtonWrapCaption = 14,
		msoButtonIconAndWrapCaptionBelow = 15
	}
}
