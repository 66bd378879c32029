/*
 * Error callback: handlers get only the error args, with no sender.
 */
using System;

namespace ObroVik.MSO
{
	public delegate void OBDELIXError_EventHandler(OBDELIXErrorEventArgs e);
}
