using System;

namespace ObroVik.MSO
{
	/// <summary>
	/// Picks the load behavior flags of the add-in from a check list.
	/// </summary>
	internal class OBDELIXLoadBehaviorEditor : OBDELIXFlagsEditor
	{
		public OBDELIXLoadBehaviorEditor() : base(typeof(OBDELIXLoadBehavior))
		{
		}
	}
}
