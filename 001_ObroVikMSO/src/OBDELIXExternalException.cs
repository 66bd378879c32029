using System;

namespace ObroVik.MSO
{
	/// <summary>
	/// Marks an exception thrown by the add-in's own event code, so that DoError names the add-in
	/// rather than the library; the original exception is the inner one.
	/// </summary>
	public class OBDELIXExternalException : Exception
	{
		public OBDELIXExternalException(string message, Exception inner) : base(message, inner) {}

		public static Exception Wrap(Exception e)
		{
			if (e == null || e is OBDELIXExternalException) return e;
			return new OBDELIXExternalException(e.Message, e);
		}
	}
}
