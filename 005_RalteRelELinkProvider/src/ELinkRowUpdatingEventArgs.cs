namespace RalteRel.ELinkProvider
{
	/// <summary>
	/// Represents the method that handles the RowUpdating event.
	/// </summary>
	public delegate void ELinkRowUpdatingEventHandler(object sender, ELinkRowUpdatingEventArgs e);
}
