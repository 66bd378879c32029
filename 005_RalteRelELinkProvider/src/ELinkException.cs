using System;

namespace RalteRel.ELinkProvider
{
	//********** Class ELinkException *************

	/// <summary>
	/// Description of ELinkException
	/// </summary>
	[Serializable]
	public class ELinkException : SystemException
	{
		/// <summary>
		/// Thrown when the server gives no session id, returns invalid XML, or returns a SOAP
		/// fault. It derives from SystemException.
		/// </summary>
		public ELinkException() : base() {}
		public ELinkException(string message) : base(message) {}
		public ELinkException(string message, System.Exception innerException) : base(message, innerException) {}
	}
}
/*
 <SOAP-ENV:Envelope xmlns:SOAP-ENV="http://schemas.xmlsoap.org/soap/envelope"
 xmlns:elink="http://www.elinksuite.com">
<SOAP-ENV:Body>
<SOAP-ENV:Fault>
<faultcode>SOAP-ENV:Server</faultcode>
<faultstring>SERVER_NOT_AVAILABLE</faultstring>
</SOAP-ENV:Fault>
</SOAP-ENV:Body>
</SOAP-ENV:Envelope>
*/
