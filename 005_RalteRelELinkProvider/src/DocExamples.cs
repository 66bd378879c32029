using System.Data;

namespace RalteRel.ELinkProvider
{
	//********** Class DocExamples *************

	/// <summary>
	/// Summary description for DocExamples.
	/// </summary>
	internal class DocExamples
	{
		/// <summary>
		/// Builds an update for key 1435 with one detail for key 7990 and inserts it. The
		/// connection is never opened in this example.
		/// </summary>
		public void DetailExample()
		{
			ELinkConnection connection = new ELinkConnection();

			UpdateEntity order = new UpdateEntity("PROJ", 1435, connection);
			Detail orderDetail = new Detail("CONT", 7990);
			order.InsertDetail( orderDetail );
			order.Insert();
		}
		public void ELinkConnectionExample()
		{
			// Create a connection to the server and authenticate the session.
			ELinkConnection connection = new ELinkConnection();
			connection.ConnectionString = "Server=http://myserver/elinkapps/elink.dll;Database=MyAlias;User=myuser;Password=mypassword";

			// Close in the finally block runs even when Open throws. Close still sends a logout
			// request, so Server must be set for it to succeed.
			try
			{
				connection.Open();
				if( connection.State == ConnectionState.Open ) {
					// Now that we've opened a connection
					// do work here.
				}
			}
			finally
			{
				connection.Close();
			}
		}
	}
}
