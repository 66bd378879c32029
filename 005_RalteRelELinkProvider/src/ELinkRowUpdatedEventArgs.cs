namespace RalteRel.ELinkProvider
{
	/// <summary>
	/// Represents the method that handles the RowUpdated event.
	/// </summary>
	public delegate void ELinkRowUpdatedEventHandler(object sender, ELinkRowUpdatedEventArgs e);
}
