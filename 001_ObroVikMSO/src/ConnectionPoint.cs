using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	/// <summary>
	/// One of the module's own connection points: Advise wraps the caller's sink through the
	/// factory and keeps it under a cookie; enumerating the point yields the wrapped sinks.
	/// </summary>
	internal class ConnectionPoint : UCOMIConnectionPoint, IEnumerable
	{
		private OBDELIXAddinModule module;
		private Guid id;
		private ConnectionFactory factory;
		private SortedList sinks = new SortedList();
		private int lastCookie = 0;

		internal ConnectionPoint(OBDELIXAddinModule module, Guid id, ConnectionFactory factory)
		{
			this.module = module;
			this.id = id;
			this.factory = factory;
		}

		internal Guid ID
		{
			get { return id; }
		}

		public IEnumerator GetEnumerator()
		{
			return new ArrayList(sinks.GetValueList()).GetEnumerator();
		}

		void UCOMIConnectionPoint.GetConnectionInterface(out Guid pIID)
		{
			pIID = id;
		}

		void UCOMIConnectionPoint.GetConnectionPointContainer(out UCOMIConnectionPointContainer ppCPC)
		{
			ppCPC = module;
		}

		void UCOMIConnectionPoint.Advise(object pUnkSink, out int pdwCookie)
		{
			lastCookie++;
			sinks[lastCookie] = factory(pUnkSink);
			pdwCookie = lastCookie;
		}

		void UCOMIConnectionPoint.Unadvise(int dwCookie)
		{
			sinks.Remove(dwCookie);
		}

		void UCOMIConnectionPoint.EnumConnections(out UCOMIEnumConnections ppEnum)
		{
			throw new NotImplementedException();
		}
	}

	/// <summary>
	/// The module's connection points in the order they were created, found by their interface id.
	/// </summary>
	internal class ConnectionPointCollection
	{
		private ArrayList items = new ArrayList();
		private ArrayList keys = new ArrayList();

		internal int Count
		{
			get { return items.Count; }
		}

		internal object this[int index]
		{
			get { return items[index]; }
		}

		internal void Add(object item, Guid key)
		{
			items.Add(item);
			keys.Add(key);
		}

		internal object FindItem(Guid key)
		{
			int i = keys.IndexOf(key);
			return i >= 0 ? items[i] : null;
		}
	}
}
