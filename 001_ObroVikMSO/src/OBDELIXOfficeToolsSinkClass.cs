using System;
using System.Reflection;

namespace ObroVik.MSO
{
	/// <summary>
	/// A sink advised on the OBDELIXOfficeToolsID connection point: host events such as "Quit"
	/// reach it as a late-bound call of the method with the event's name.
	/// </summary>
	internal class OBDELIXOfficeToolsSinkClass
	{
		private object sink;

		internal OBDELIXOfficeToolsSinkClass(object sink)
		{
			this.sink = sink;
		}

		internal void DoEvent(string eventName, object[] args)
		{
			sink.GetType().InvokeMember(eventName, BindingFlags.InvokeMethod, null, sink, args);
		}
	}
}
