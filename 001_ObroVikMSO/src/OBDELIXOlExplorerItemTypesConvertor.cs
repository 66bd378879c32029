using System;
using System.ComponentModel;

namespace ObroVik.MSO
{
	/// <summary>
	/// Shows the Outlook folder item type flags as their names and parses that text back.
	/// </summary>
	internal class OBDELIXOlExplorerItemTypesConvertor : EnumConverter
	{
		public OBDELIXOlExplorerItemTypesConvertor() : base(typeof(OBDELIXOlExplorerItemTypes))
		{
		}
	}
}
