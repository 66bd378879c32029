namespace RalteRel.ELinkProvider
{
	/// <summary>
	/// General class used primarily by Documenter for .NET, which adds code comments
	/// to the .NET framework based on assignment of this attribute to the namespace.
	/// </summary>
	/// <exclude />
	class NamespaceDoc
	{
		// No variables allowed in this class.
		private NamespaceDoc()
		{}
	}
}
