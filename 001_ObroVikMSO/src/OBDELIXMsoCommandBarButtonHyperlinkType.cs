/*
 * Three values, chosen one at a time; 0 is None.
 */
using System;

namespace ObroVik.MSO
{
	/// <summary>Office's MsoCommandBarButtonHyperlinkType values.</summary>
	public enum OBDELIXMsoCommandBarButtonHyperlinkType
	{
		obdelixMsoCommandBarButtonHyperlinkNone = 0, obdelixMsoCommandBarButtonHyperlinkOpen = 1,
		obdelixMsoCommandBarButtonHyperlinkInsertPicture = 2
	}
}
