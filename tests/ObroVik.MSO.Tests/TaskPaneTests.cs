using System;
using ObroVik.MSO;
using Xunit;

namespace ObroVik.MSO.Tests
{
	/// <summary>
	/// The module's task pane collection: a pane is held once and knows its collection, and the
	/// collection empties itself through the panes' own Dispose.
	/// </summary>
	public class TaskPaneTests
	{
		[Fact]
		public void TaskPaneCollectionHoldsEachPaneOnceAndClearsThroughDispose()
		{
			OBDELIXTaskPaneCollection panes = new OBDELIXTaskPaneCollection(null);
			OBDELIXTaskPane first = new OBDELIXTaskPane();
			OBDELIXTaskPane second = new OBDELIXTaskPane();
			panes.Add(first);
			panes.Add(second);
			panes.Add(first);

			Assert.Equal(2, panes.Count);
			Assert.Same(panes, first.Collection);
			Assert.Equal(1, panes.IndexOf(second));

			first.Dispose();
			Assert.Single(panes);
			Assert.Null(first.Collection);

			panes.Clear();
			Assert.Empty(panes);
			Assert.Null(second.Collection);
		}
	}
}
