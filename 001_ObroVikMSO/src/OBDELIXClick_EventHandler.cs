/*
 * Callback signature for a control click; it receives only the sender.
 */
using System;

namespace ObroVik.MSO
{
	public delegate void OBDELIXClick_EventHandler(object sender);
}
