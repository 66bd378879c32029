namespace RalteRel.ELinkProvider
{
	/// <summary>
	/// Updates data to the host application.
	/// </summary>
	public class UpdateEntity : InsertEntity
	{
		/// <summary>
		/// Initializes a new instance of this class.
		/// </summary>
		public UpdateEntity()
		{}

		/// <summary>
		/// Initializes a new instance of this class.
		/// </summary>
		public UpdateEntity(string target, long key, ELinkConnection connection)
		{
			Target = target;
			Connection = connection;
			_key = key;
		}

		/// <summary>
		/// Gets or sets the key of the table to update.
		/// </summary>
		public long Key
		{
			get { return _key; }
			set { _key = value; }
		}
	}
}
