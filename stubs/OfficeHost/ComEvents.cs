// Office stand-in host: the connection points through which the stand-in's objects raise their
// events, as an Office application does. A sink advises on a point found by its event
// interface's IID; an event reaches it as a call of the member of that name on the interface
// (or, for a sink without it, on the sink itself), and ref arguments come back in the array.
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.InteropServices;

namespace OfficeHost
{
	/// <summary>
	/// A host object that offers connection points for the IIDs it is given.
	/// </summary>
	public class EventSource : UCOMIConnectionPointContainer
	{
		private readonly ArrayList points = new ArrayList();

		protected EventSource(params string[] iids)
		{
			foreach (string iid in iids)
				points.Add(new ConnectionPoint(this, new Guid(iid)));
		}

		public void FindConnectionPoint(ref Guid riid, out UCOMIConnectionPoint ppCP)
		{
			foreach (ConnectionPoint point in points)
				if (point.Iid == riid) { ppCP = point; return; }
			if (Offers(riid))
			{
				ConnectionPoint point = new ConnectionPoint(this, riid);
				points.Add(point);
				ppCP = point;
				return;
			}
			// CONNECT_E_NOCONNECTION, as a COM object answers for an interface it does not source
			throw new COMException("No connection point for " + riid.ToString("B"), unchecked((int)0x80040200));
		}

		/// <summary>
		/// Whether a connection point is made on demand for an IID not given at construction.
		/// </summary>
		protected virtual bool Offers(Guid iid) { return false; }

		public void EnumConnectionPoints(out UCOMIEnumConnectionPoints ppEnum)
		{
			throw new COMException("Not implemented", unchecked((int)0x80004001));
		}

		/// <summary>
		/// Raises an event on every advised sink; ref arguments are updated in args. With args
		/// null each parameter takes the object that ArgumentFor gives for it.
		/// </summary>
		internal void Fire(string name, params object[] args)
		{
			foreach (ConnectionPoint point in points)
				point.Fire(name, args);
		}

		/// <summary>
		/// The host's own object for an event parameter (its document or window), null if none.
		/// </summary>
		internal virtual object ArgumentFor(ParameterInfo parameter) { return null; }
	}

	internal class ConnectionPoint : UCOMIConnectionPoint
	{
		internal readonly Guid Iid;
		private readonly EventSource owner;
		private readonly SortedList sinks = new SortedList();
		private int nextCookie = 1;

		internal ConnectionPoint(EventSource owner, Guid iid)
		{
			this.owner = owner;
			Iid = iid;
		}

		public void GetConnectionInterface(out Guid pIID) { pIID = Iid; }

		public void GetConnectionPointContainer(out UCOMIConnectionPointContainer ppCPC) { ppCPC = owner; }

		public void Advise(object pUnkSink, out int pdwCookie)
		{
			lock (sinks)
			{
				pdwCookie = nextCookie++;
				sinks.Add(pdwCookie, pUnkSink);
			}
		}

		public void Unadvise(int dwCookie)
		{
			lock (sinks)
			{
				if (!sinks.ContainsKey(dwCookie))
					throw new COMException("Unknown cookie", unchecked((int)0x80040200));
				sinks.Remove(dwCookie);
			}
		}

		public void EnumConnections(out UCOMIEnumConnections ppEnum)
		{
			throw new COMException("Not implemented", unchecked((int)0x80004001));
		}

		internal void Fire(string name, object[] args)
		{
			object[] current;
			lock (sinks)
			{
				current = new object[sinks.Count];
				sinks.Values.CopyTo(current, 0);
			}
			foreach (object sink in current)
			{
				MethodInfo method = null;
				foreach (Type iface in sink.GetType().GetInterfaces())
					if (iface.GUID == Iid)
					{
						method = iface.GetMethod(name);
						break;
					}
				if (method == null)
					method = sink.GetType().GetMethod(name);
				if (method == null)
					continue;
				ParameterInfo[] parameters = method.GetParameters();
				object[] values = args ?? Array.ConvertAll(parameters, owner.ArgumentFor);
				if (parameters.Length != values.Length)
					continue;
				for (int i = 0; i < values.Length; i++)
				{
					// a value typed in a command (event Name true 3) takes the parameter's type
					Type type = parameters[i].ParameterType.IsByRef ? parameters[i].ParameterType.GetElementType() : parameters[i].ParameterType;
					if (values[i] is string && type != typeof(string) && type != typeof(object))
						values[i] = type.IsEnum ? Enum.Parse(type, (string)values[i], true) : Convert.ChangeType(values[i], type);
				}
				try
				{
					method.Invoke(sink, values);
				}
				catch (TargetInvocationException e)
				{
					// A sink's failure goes back to the host as an HRESULT, which the host ignores.
					Host.Log("  event " + name + ": the sink failed: " + e.InnerException.Message);
				}
			}
		}
	}
}
