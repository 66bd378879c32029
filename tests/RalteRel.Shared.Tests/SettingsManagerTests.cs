using System;
using Xunit;
using RalteRel.Shared;

namespace RalteRel.Shared.Tests
{
	public class SettingsManagerTests
	{
		[Fact]
		public void SetPropertyIsReadBackThroughTheRegistry() {
			SettingsManager settings = new SettingsManager( "Tests" + Guid.NewGuid().ToString( "N" ) );
			Assert.Equal( "fallback", settings.GetProperty( "Server", "fallback" ) );
			settings.SetProperty( "Server", "http://127.0.0.1/elink.dll" );
			Assert.Equal( "http://127.0.0.1/elink.dll", settings.GetProperty( "Server", "fallback" ) );
			settings.DeleteProperty( "Server" );
			Assert.Throws<ArgumentException>( () => settings.DeleteProperty( "Server" ) );
		}
	}
}
