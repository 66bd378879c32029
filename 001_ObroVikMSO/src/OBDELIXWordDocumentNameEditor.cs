using System;

namespace ObroVik.MSO
{
	/// <summary>
	/// Picks the document (.doc, .dot) of a Word document module.
	/// </summary>
	internal class OBDELIXWordDocumentNameEditor : OBDELIXFileNameEditor
	{
		protected override string Filter
		{
			get { return "Word Documents (*.doc;*.dot)|*.doc;*.dot"; }
		}
	}
}
