using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	/// <summary>
	/// What a Visual Studio build covers, as its build events report it (EnvDTE values).
	/// </summary>
	[ComVisible(false)]
	public enum vsBuildScope
	{
		vsBuildScopeSolution = 1,
		vsBuildScopeBatch = 2,
		vsBuildScopeProject = 3
	}
}
