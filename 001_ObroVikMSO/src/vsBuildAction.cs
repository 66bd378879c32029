using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	/// <summary>
	/// The kind of a Visual Studio build, as its build events report it (EnvDTE values).
	/// </summary>
	[ComVisible(false)]
	public enum vsBuildAction
	{
		vsBuildActionBuild = 1,
		vsBuildActionRebuildAll = 2,
		vsBuildActionClean = 3,
		vsBuildActionDeploy = 4
	}
}
