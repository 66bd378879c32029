using System;
using System.Windows.Forms;
using Xunit;
using RalteRel.Shared;

namespace RalteRel.Shared.Tests
{
	public class ErrorHandlerTests
	{
		[Fact]
		public void ShowUserErrorShowsAModalBoxUnderTheProductName() {
			string caption = null;
			Timer timer = new Timer();
			timer.Interval = 200;
			timer.Tick += delegate {
				foreach( Form form in Application.OpenForms ) {
					if( form.Modal ) {
						caption = form.Text;
						form.Close();
						timer.Stop();
						return;
					}
				}
			};
			timer.Start();
			ErrorHandler.ShowUserError( "The server returned invalid xml." );
			// The product name is the caption; with no entry assembly, Mono takes it from the caller.
			Assert.Equal( "RalteRel.Shared", caption );
		}
	}
}
