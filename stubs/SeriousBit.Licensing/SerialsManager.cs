// Stand-in for the commercial SeriousBit.Licensing library, which no package registry serves.
// It holds only the members that 003's registration form and installer call. No serial can be
// checked without the real library, so IsValid refuses every key.
namespace SeriousBit.Licensing
{
	public class SerialsManager
	{
		public SerialsManager(string productName, string publicKey)
		{
			PublicKey = publicKey;
		}

		public string PublicKey { get; set; }

		public bool IsValid(string serial)
		{
			return false;
		}
	}
}
