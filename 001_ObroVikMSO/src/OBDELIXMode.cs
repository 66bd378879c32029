using System;

namespace ObroVik.MSO
{
	/// <summary>The registration operation the designer runs.</summary>
	public enum OBDELIXMode
	{
		Unknown = 0, Register = 1, Unregister = 2
	}
}
