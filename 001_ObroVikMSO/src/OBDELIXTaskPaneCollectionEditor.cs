using System;
using System.ComponentModel.Design;

namespace ObroVik.MSO
{
	/// <summary>
	/// Edits the module's task panes; the Add button creates an OBDELIXTaskPane.
	/// </summary>
	internal class OBDELIXTaskPaneCollectionEditor : CollectionEditor
	{
		public OBDELIXTaskPaneCollectionEditor(Type type) : base(type)
		{
		}

		protected override Type CreateCollectionItemType()
		{
			return typeof(OBDELIXTaskPane);
		}
	}
}
