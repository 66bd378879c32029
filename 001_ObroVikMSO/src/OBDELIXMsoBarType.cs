/*
 * Three plain values with no Flags attribute, so exactly one is chosen.
 */
using System;

namespace ObroVik.MSO
{
	/// <summary>Office's MsoBarType values.</summary>
	public enum OBDELIXMsoBarType
	{
		obdelixMsoBarTypeNormal = 0, obdelixMsoBarTypeMenuBar = 1, obdelixMsoBarTypePopup = 2
	}
}
