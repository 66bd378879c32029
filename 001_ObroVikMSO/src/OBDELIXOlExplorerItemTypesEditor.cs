using System;

namespace ObroVik.MSO
{
	/// <summary>
	/// Picks the Outlook folder item types of an explorer command bar or folder page from a check list.
	/// </summary>
	internal class OBDELIXOlExplorerItemTypesEditor : OBDELIXFlagsEditor
	{
		public OBDELIXOlExplorerItemTypesEditor() : base(typeof(OBDELIXOlExplorerItemTypes))
		{
		}
	}
}
