namespace RalteRel.Shared
{
	/// <summary>
	/// Carries no members; it exists only so the namespace has a type to hang documentation on.
	/// </summary>
	internal class NamespaceDoc
	{
		#region Constructors

		// No one should create us.
		private NamespaceDoc()
		{
		}

		#endregion
	}
}
