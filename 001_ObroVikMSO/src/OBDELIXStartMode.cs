using System;

namespace ObroVik.MSO
{
	/// <summary>The add-in's start modes, in the order of Consts.obdelixStartModeNames.</summary>
	public enum OBDELIXStartMode
	{
		smFirstStart = 0, smStartUp = 1, smExternal = 2
	}
}
