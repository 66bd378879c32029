using System;

namespace ObroVik.MSO
{
	/// <summary>
	/// Picks the Outlook item types of an inspector command bar from a check list.
	/// </summary>
	internal class OBDELIXOlInspectorItemTypesEditor : OBDELIXFlagsEditor
	{
		public OBDELIXOlInspectorItemTypesEditor() : base(typeof(OBDELIXOlInspectorItemTypes))
		{
		}
	}
}
