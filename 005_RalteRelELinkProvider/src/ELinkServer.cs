/*
 * Holds an eLink server address, which must end in /elink.dll, plus cookie creation and expiry
 * times that callers set and read.
 */
namespace RalteRel.ELinkProvider
{
	//********** Class ELinkServer *************

	public class ELinkServer
	{
		private System.DateTime _cookieCreated;
		private System.DateTime _cookieExpires;
		private System.Uri _address;
		
		public ELinkServer( System.Uri address )
		{
			// A trailing slash is dropped before the check, so an address ending in "elink.dll/"
			// is accepted and stored without the slash.
			string uri = address.ToString().TrimEnd('/');
			
			if( !uri.EndsWith("/elink.dll") )
				throw new System.ArgumentException("The address is not a valid eLink server.");

			_address = new System.Uri(uri);
			_cookieCreated = System.DateTime.MinValue;
			_cookieExpires = System.DateTime.MaxValue;
		}

		public System.Uri Address
		{
			get {return _address;}
		}

		public System.DateTime CookieCreated
		{
			get {return _cookieCreated;}
			set {_cookieCreated = value;}
		}

		public System.DateTime CookieExpires
		{
			get {return _cookieExpires;}
			set {_cookieExpires = value;}
		}

		public override string ToString()
		{
			if( _address != null ) 
				return _address.ToString();
			else
				return "";
		}
	}
}
