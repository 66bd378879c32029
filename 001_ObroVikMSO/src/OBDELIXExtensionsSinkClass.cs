using System;
using System.Reflection;

namespace ObroVik.MSO
{
	/// <summary>
	/// A sink advised on the OBDELIXExtensionsID connection point: the module's extension events
	/// reach it as a late-bound call of the method with the event's name.
	/// </summary>
	internal class OBDELIXExtensionsSinkClass
	{
		private object sink;

		internal OBDELIXExtensionsSinkClass(object sink)
		{
			this.sink = sink;
		}

		internal void DoEvent(string eventName, object[] args)
		{
			sink.GetType().InvokeMember(eventName, BindingFlags.InvokeMethod, null, sink, args);
		}
	}
}
