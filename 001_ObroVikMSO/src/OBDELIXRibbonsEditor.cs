using System;

namespace ObroVik.MSO
{
	/// <summary>
	/// Picks the ribbons a component is built for from a check list.
	/// </summary>
	internal class OBDELIXRibbonsEditor : OBDELIXFlagsEditor
	{
		public OBDELIXRibbonsEditor() : base(typeof(OBDELIXRibbons))
		{
		}
	}
}
