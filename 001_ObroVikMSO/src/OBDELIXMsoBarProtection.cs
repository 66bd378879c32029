/*
 * These flags can be combined; for example, NoResize 2 plus NoMove 4 gives 6, which sets both.
 */
using System;

namespace ObroVik.MSO
{
	/// <summary>Office's MsoBarProtection flags.</summary>
	[Flags]
	public enum OBDELIXMsoBarProtection
	{
		obdelixMsoBarNoProtection = 0, obdelixMsoBarNoCustomize = 1, obdelixMsoBarNoResize = 2,
		obdelixMsoBarNoMove = 4, obdelixMsoBarNoChangeVisible = 8, obdelixMsoBarNoChangeDock = 16,
		obdelixMsoBarNoVerticalDock = 32, obdelixMsoBarNoHorizontalDock = 64
	}
}
