using System;

namespace ObroVik.MSO
{
	/// <summary>The fmAction values an MS Forms control passes to BeforeDropOrPaste.</summary>
	public enum OBDELIXAction
	{
		fmActionCut = 0, fmActionCopy = 1, fmActionPaste = 2, fmActionDragDrop = 3
	}
}
