using System;

namespace ObroVik.MSO
{
	/// <summary>The controls of a popup.</summary>
	public class OBDELIXCommandBarPopupControlCollection : OBDELIXBaseControlCollection
	{
		public OBDELIXCommandBarPopupControlCollection(OBDELIXCommandBarPopup owner) : base(owner) {}
	}
}
