using System;

namespace ObroVik.MSO
{
	/// <summary>
	/// An exception thrown by a sink on one of the module's connection points; the message names
	/// the connection point.
	/// </summary>
	public class OBDELIXExtensionsException : OBDELIXExternalException
	{
		public OBDELIXExtensionsException(string message, Exception inner) : base(message, inner) {}

		public static Exception Wrap(Exception e, string connectionPointID)
		{
			return new OBDELIXExtensionsException("A sink of the connection point " + connectionPointID + " has fired an exception: " + e.Message, e);
		}
	}
}
