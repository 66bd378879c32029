namespace ObroVik.MSO
{
	/// <summary>
	/// Represents the entry of mapi object.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	internal class EntryID : System.IDisposable
	{
		/// <summary>
		/// Set once by Free so a second Dispose does not free the entry buffer twice.
		/// </summary>
		private bool disposed = false;
		private uint cb = 0;
		private System.IntPtr entryID = System.IntPtr.Zero;

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="cb">Length of the entry.</param>
		/// <param name="entryID">Pointer to the entry.</param>
		internal EntryID(uint cb, System.IntPtr entryID)
		{
			// The buffer is taken over, not copied; this object frees it with MAPIFreeBuffer, so
			// the caller must not free it again.
			this.cb = cb;
			this.entryID = entryID;
		}

		/// <summary>
		/// Releases the unmanaged resource.
		/// </summary>
		public void Dispose()
		{
			this.Free();
			System.GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Releases the unmanaged resource.
		/// </summary>
		protected virtual void Free()
		{
			// There is no finalizer, so an EntryID that is never disposed keeps its buffer.
			if (!this.disposed)
			{
				this.disposed = true;
				
				// Release the unmanaged pointer.
				if (this.entryID != System.IntPtr.Zero)
				{
					MAPIInvoke.MAPIFreeBuffer(this.entryID);
				}
			}
		}

		/// <summary>
		/// Gets the length of the entry.
		/// </summary>
		public uint Length
		{
			get
			{
				return this.cb;
			}
		}

		/// <summary>
		/// Gets the pointer to the entry.
		/// </summary>
		public System.IntPtr Entry
		{
			get
			{
				return this.entryID;
			}
		}
	}

	/// <summary>
	/// Represents the MAPI table.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	internal class MAPITable : System.IDisposable
	{
		private bool disposed = false;
		private System.IntPtr nativePtr = System.IntPtr.Zero;
		private IMAPITable mapiInterface = null;

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="lpTable">Pointer to the MAPI object.</param>
		internal MAPITable(System.IntPtr lpTable)
		{
			object unkObj = null;
			System.IntPtr iPtr = System.IntPtr.Zero;

			// The interface pointer from QueryInterface carries its own reference, and the finally
			// block releases that reference at once. The object then lives on through the runtime
			// wrapper held in mapiInterface, while nativePtr keeps the raw pointer value.
			try
			{
				//	Get GUID for the interface.
				System.Guid ifGUID = typeof(IMAPITable).GUID;

				// Query an interface pointer for the object.
				System.Runtime.InteropServices.Marshal.QueryInterface(lpTable, ref ifGUID, out iPtr);

				// When QueryInterface finds no such interface, iPtr stays zero and the constructor
				// returns normally. mapiInterface is then null and every later call fails.
				if (iPtr != System.IntPtr.Zero)
				{
					// Store the native pointer.
					this.nativePtr = iPtr;

					//	Cast a pointer to the object.
					unkObj = System.Runtime.InteropServices.Marshal.GetObjectForIUnknown(iPtr);

					// CastUnknown is virtual and is called from the constructor, so an override
					// runs before the subclass's own field initializers have finished.
					if (!this.CastUnknown(unkObj))
					{
						throw new System.Runtime.InteropServices.COMException("Can't cast the pointer to an instance of the " + this.GetType().Name + " class.");
					}
				}
			}
			finally
			{
				// Return unmanaged pointer to the pool,
				if (iPtr != System.IntPtr.Zero)
				{
					System.Runtime.InteropServices.Marshal.Release(iPtr);
				}
			}
		}

		/// <summary>
		/// Releases all unmanaged resources.
		/// </summary>
		public void Dispose()
		{
			this.Free();
			System.GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Explicit operator, that can automatically create temporary MAPITable. 
		/// You shouldn't use this operator.
		/// </summary>
		/// <param name="unk">IUnknown pointer</param>
		/// <returns>A new MAPITable object.</returns>
		public static explicit operator MAPITable(System.IntPtr unk)
		{
			return new MAPITable(unk);
		}
		
		/// <summary>
		/// Call the IMAPITable::GetRowCount function.
		/// </summary>
		public int GetRowCount(int ulFlags)
		{
			int lpcRows = 0;

			// The HRESULT is dropped, so a failed call returns zero rows rather than throwing.
			this.mapiInterface.GetRowCount(ulFlags, out lpcRows);


			return lpcRows;
		}


		/// <summary>
		/// Gets the entry for the current item.
		/// </summary>
		/// <returns>The EntryID object.</returns>
		public EntryID GetEntryID(int index)
		{
			// The size of the entry identifier.
			uint cb = 0;

			// The entry for the current object.
			EntryID iEntry = null;

			// The unmanaged pointer for the object where the entry will be saved.
			System.IntPtr lpPropArray = System.IntPtr.Zero;

			// The unmanaged pointer to the object with tags.
			System.IntPtr propTags = System.Runtime.InteropServices.Marshal.AllocHGlobal(8);

			// The unmanaged pointer to the object were the iterator's pointer will be saved.
			System.IntPtr lpRowSet = System.Runtime.InteropServices.Marshal.AllocHGlobal(16);

			// The block allocated above, kept so it is released with the matching allocator.
			System.IntPtr hRowSet = lpRowSet;

			// Reads and writes below go through 32-bit offsets and casts, so this layout holds
			// only in a 32-bit process. For example the row set's lpProps sits at offset 12 and
			// the value's data at offset 8.
			try
			{
				// cValues = 1
				System.Runtime.InteropServices.Marshal.WriteInt32(propTags, 1);

				// Sets the columns to only the PR_ENTRYID column.
				System.Runtime.InteropServices.Marshal.WriteInt32(new System.IntPtr((int)propTags + 4), 0x0FFF0102);

				// Call the SetColumns method.
				if (this.mapiInterface.SetColumns(propTags, 2) != 0)
				{
					// A failure here returns null, but the finally block still runs and frees both
					// lpPropArray (still zero) and lpRowSet.
					return null;
				}

				// Move to the special row.
				if (this.mapiInterface.SeekRow(0, index, out index) != 0)
				{
					return null;
				}

				// cRows
				System.Runtime.InteropServices.Marshal.WriteInt32(lpRowSet, 1);

				// cValues
				System.Runtime.InteropServices.Marshal.WriteInt32(new System.IntPtr((int)lpRowSet + 4), 0);

				// ulRecType
				System.Runtime.InteropServices.Marshal.WriteInt32(new System.IntPtr((int)lpRowSet + 8), 1);

				// lpValues
				System.Runtime.InteropServices.Marshal.WriteInt32(new System.IntPtr((int)lpRowSet + 12), 0);

				// QueryRows replaces lpRowSet with a buffer allocated by MAPI. From this point the
				// finally block frees that buffer as well as the earlier AllocHGlobal block.
				if (this.mapiInterface.QueryRows(1, 0, out lpRowSet) != 0)
				{
					return null;
				}

				// rgsPropValue
				lpPropArray = new System.IntPtr(System.Runtime.InteropServices.Marshal.ReadInt32(new System.IntPtr((int)lpRowSet + 12)));

				// ulPropTag
				int ulPropTag = System.Runtime.InteropServices.Marshal.ReadInt32(lpPropArray);
				// A row with no entry ID comes back with a different tag, for example an error
				// type, and is treated as not found.
				if (ulPropTag != 0x0FFF0102)
				{
					return null;
				}

				// ent.cb
				cb = (uint)System.Runtime.InteropServices.Marshal.ReadInt32(new System.IntPtr((int)lpPropArray + 8));

				// ent.lpb
				System.IntPtr lpb = new System.IntPtr(System.Runtime.InteropServices.Marshal.ReadInt32(new System.IntPtr((int)lpPropArray + 12)));

				// Copy the entry bytes into a buffer of its own, since the property buffer is freed below.
				byte[] bytes = new byte[cb];
				System.Runtime.InteropServices.Marshal.Copy(lpb, bytes, 0, (int)cb);
				System.IntPtr lpEntry;
				if (MAPIInvoke.MAPIAllocateBuffer(cb, out lpEntry) != 0)
				{
					return null;
				}
				System.Runtime.InteropServices.Marshal.Copy(bytes, 0, lpEntry, (int)cb);
				iEntry = new EntryID(cb, lpEntry);
			}
			finally
			{
				// Release the unmanaged pointer.
				MAPIInvoke.MAPIFreeBuffer(lpPropArray);

				// Release the unmanaged pointer.
				if (lpRowSet != hRowSet)
				{
					MAPIInvoke.MAPIFreeBuffer(lpRowSet);
				}
				System.Runtime.InteropServices.Marshal.FreeHGlobal(hRowSet);

				// Free the memory occupied by the pointer to the group properties.
				System.Runtime.InteropServices.Marshal.FreeHGlobal(propTags);
			}

			return iEntry;
		}


		/// <summary>
		/// Free the memory occupied by MAPI interface.
		/// </summary>
		protected virtual void Free()
		{
			if (!this.disposed)
			{
				this.disposed = true;

				// Release the unmanaged pointer.
				if (this.nativePtr != System.IntPtr.Zero)
				{
					System.Runtime.InteropServices.Marshal.Release(this.nativePtr);
				}
				// Zeroed after the release so that a repeated Free cannot release it twice.
				this.nativePtr = System.IntPtr.Zero;

				// Release the object.
				this.mapiInterface = null;
			}
		}

		/// <summary>
		/// Tries to cast the pointer to the object to the IMAPITable interface.
		/// </summary>
		/// <param name="unkObj">The pointer to the object will be cast to the interface.</param>
		/// <returns>True if the operations was successful.</returns>
		protected virtual bool CastUnknown(object unkObj)
		{
			this.mapiInterface = unkObj as IMAPITable;
			return (this.mapiInterface != null);
		}
		/// <summary>
		/// Gets an unmanaged pointer to the interface.
		/// </summary>
		public System.IntPtr UnknownPtr
		{
			get
			{
				return this.nativePtr;
			}
		}
	}

	/// <summary>
	/// Represents the MAPI session.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	internal class MAPISession : System.IDisposable
	{
		private bool disposed = false;
		private System.IntPtr nativePtr = System.IntPtr.Zero;
		private IMAPISession mapiInterface = null;

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="lpSession">Pointer to the MAPI object.</param>
		internal MAPISession(System.IntPtr lpSession)
		{
			// Same pattern as the MAPITable constructor: the reference from QueryInterface is
			// released at once, and the runtime wrapper keeps the session alive.
			object unkObj = null;
			System.IntPtr iPtr = System.IntPtr.Zero;

			try
			{
				//	Get GUID for the interface.
				System.Guid ifGUID = typeof(IMAPISession).GUID;

				// Query an interface pointer for the object.
				System.Runtime.InteropServices.Marshal.QueryInterface(lpSession, ref ifGUID, out iPtr);

				if (iPtr != System.IntPtr.Zero)
				{
					// Store the native pointer.
					this.nativePtr = iPtr;

					//	Cast a pointer to the object.
					unkObj = System.Runtime.InteropServices.Marshal.GetObjectForIUnknown(iPtr);

					this.mapiInterface = unkObj as IMAPISession;
					if (this.mapiInterface == null)
					{
						throw new System.Runtime.InteropServices.COMException("Can't cast the pointer to an instance of the MAPISession class.");
					}
				}
			}
			finally
			{
				// Return unmanaged pointer to the pool,
				if (iPtr != System.IntPtr.Zero)
				{
					System.Runtime.InteropServices.Marshal.Release(iPtr);
				}
			}
		}

		/// <summary>
		/// Releases all unmanaged resources and releases the MAPI session.
		/// </summary>
		public void Dispose()
		{
			// Dispose releases only the interface pointer. It does not log off; call Logoff first
			// to end the session.
			if (!this.disposed)
			{
				this.disposed = true;

				// Release the unmanaged pointer.
				if (this.nativePtr != System.IntPtr.Zero)
				{
					System.Runtime.InteropServices.Marshal.Release(this.nativePtr);
				}
				this.nativePtr = System.IntPtr.Zero;

				// Release the object.
				this.mapiInterface = null;
			}

			System.GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Gets an unmanaged pointer to the interface.
		/// </summary>
		public System.IntPtr UnknownPtr
		{
			get
			{
				return this.nativePtr;
			}
		}

		/// <summary>
		/// Explicit operator, that can automatically create temporary MAPISession. 
		/// You shouldn't use this operator.
		/// </summary>
		/// <param name="unk">IUnknown pointer</param>
		/// <returns>A new MAPISession object.</returns>
		public static explicit operator MAPISession(System.IntPtr unk)
		{
			return new MAPISession(unk);
		}

		/// <summary>
		/// Gets the MAPITable object that represents the message stores table. 
		/// </summary>
		public MAPITable GetMsgStoresTable(uint ulFlags)
		{
			System.IntPtr lpMsgStoresTable = System.IntPtr.Zero;
			// A nonzero HRESULT is returned as null instead of an exception, so callers must check
			// for null.
			if (this.mapiInterface.GetMsgStoresTable(ulFlags, out lpMsgStoresTable) == 0)
			{
				return new MAPITable(lpMsgStoresTable);
			}
			return null;
		}

		/// <summary>
		/// Opens a message store. 
		/// </summary>
		public MAPIMsgStore GetMsgStore(EntryID entry)
		{
			// IMsgStore unmanaged pointer
			System.IntPtr lpMsgStore = System.IntPtr.Zero;

			// IMsgStore GUID.
			System.Guid g = typeof(IMsgStore).GUID;

			// entry must not be disposed before this call, because its buffer is passed straight
			// through. The flag value 17 is given as it stands.
			if (this.mapiInterface.OpenMsgStore(0, entry.Length, entry.Entry, ref g, 
				17u, out lpMsgStore) == 0)
			{
				return new MAPIMsgStore(lpMsgStore);
			}

			return null;
		}

		/// <summary>
		/// Terminates the session.
		/// </summary>
		public void Logoff()
		{
			// Logoff is called on the wrapped interface with no null check, so calling it after
			// Dispose throws.
			this.mapiInterface.Logoff(0, 1, 0);
		}
	}

	/// <summary>
	/// Represents a generic MAPIProp class.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	internal class MAPIProp : System.IDisposable
	{
		private bool disposed = false;
		private System.IntPtr nativePtr = System.IntPtr.Zero;
		private IMAPIProp mapiInterface = null;
		
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="lpProp">Pointer to the MAPI object.</param>
		internal MAPIProp(System.IntPtr lpProp)
		{
			object unkObj = null;
			System.IntPtr iPtr = System.IntPtr.Zero;
			
			// GetGuid is virtual, so a subclass such as MAPIMsgStore asks for its own interface
			// here, before its own constructor runs.
			try
			{
				//	Get GUID of the interface.
				System.Guid ifGUID = this.GetGuid();
				
				// Query an interface pointer for the object.
				System.Runtime.InteropServices.Marshal.QueryInterface(lpProp, ref ifGUID, out iPtr);
				
				if (iPtr != System.IntPtr.Zero)
				{
					// Store the native pointer.
					this.nativePtr = iPtr;
					
					//	Cast a pointer to the object.
					unkObj = System.Runtime.InteropServices.Marshal.GetObjectForIUnknown(iPtr);
					
					// CastUnknown is virtual and runs from this constructor before a subclass
					// constructor body. MAPIMsgStore's override therefore sets its own field
					// during the base constructor.
					if (!this.CastUnknown(unkObj))
					{
						throw new System.Runtime.InteropServices.COMException("Can't cast the pointer to an instance of the " + this.GetType().Name + " class.");
					}
				}
			}
			finally
			{
				// Return unmanaged pointer to the pool,
				if (iPtr != System.IntPtr.Zero)
				{
					System.Runtime.InteropServices.Marshal.Release(iPtr);
				}
			}
		}
		/// <summary>
		/// Releases all unmanaged resources.
		/// </summary>
		public void Dispose()
		{
			this.Free();
			System.GC.SuppressFinalize(this);
		}
		/// <summary>
		/// Gets the interface GUID.
		/// </summary>
		protected virtual System.Guid GetGuid()
		{
			return typeof(IMAPIProp).GUID;
		}
		/// <summary>
		/// Tries to cast the pointer to the object to the IMAPIProp interface.
		/// </summary>
		/// <param name="unkObj">The pointer to the object will be cast to the interface.</param>
		/// <returns>True if the operations was successful.</returns>
		protected virtual bool CastUnknown(object unkObj)
		{
			this.mapiInterface = unkObj as IMAPIProp;
			return (this.mapiInterface != null);
		}
		/// <summary>
		/// Free the memory occupied by MAPI interface.
		/// </summary>
		protected virtual void Free()
		{
			if (!this.disposed)
			{
				this.disposed = true;
				
				// Release the unmanaged pointer.
				if (this.nativePtr != System.IntPtr.Zero)
				{
					System.Runtime.InteropServices.Marshal.Release(this.nativePtr);
				}
				this.nativePtr = System.IntPtr.Zero;
				
				// Release the object.
				this.mapiInterface = null;
			}
		}
		/// <summary>
		/// Gets an unmanaged pointer to the interface.
		/// </summary>
		public System.IntPtr UnknownPtr
		{
			get
			{
				return this.nativePtr;
			}
		}
		/// <summary>
		/// Explicit operator, that can automatically create temporary MAPIProp. 
		/// You shouldn't use this operator.
		/// </summary>
		/// <param name="unk">IUnknown pointer</param>
		/// <returns>A new MAPIProp object.</returns>
		public static explicit operator MAPIProp(System.IntPtr unk)
		{
			return new MAPIProp(unk);
		}
		
	}

	/// <summary>
	/// Represents the IMsgStore interface.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	internal class MAPIMsgStore : MAPIProp
	{
		/// <summary>
		/// These fields hide the base class's fields of the same name, so the base and derived
		/// parts each keep their own pointer and disposed flag.
		/// </summary>
		private bool disposed = false;
		private System.IntPtr nativePtr = System.IntPtr.Zero;
		private IMsgStore mapiInterface = null;
		private System.Collections.ArrayList connections = null;

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="lpMsgStore">Pointer to the MAPI object.</param>
		internal MAPIMsgStore(System.IntPtr lpMsgStore) : base(lpMsgStore)
		{
			object unkObj = null;
			System.IntPtr iPtr = System.IntPtr.Zero;

			// The base constructor has already queried and wrapped this same pointer. This repeats
			// the work for the derived fields, and each query's reference is released at once.
			try
			{
				//	Get GUID for the interface.
				System.Guid ifGUID = this.GetGuid();

				// Query an interface pointer for the object.
				System.Runtime.InteropServices.Marshal.QueryInterface(lpMsgStore, ref ifGUID, out iPtr);

				if (iPtr != System.IntPtr.Zero)
				{
					// Store the native pointer.
					this.nativePtr = iPtr;

					//	Cast a pointer to the object.
					unkObj = System.Runtime.InteropServices.Marshal.GetObjectForIUnknown(iPtr);

                    if (!this.CastUnknown(unkObj))
                    {
                        throw new System.Runtime.InteropServices.COMException("Can't cast the pointer to an instance of the " + this.GetType().Name + " class.");
                    }
					// Create a list of connections.
					this.connections = new System.Collections.ArrayList();
				}
			}
			finally
			{
                // Return unmanaged pointer to the pool,
                if (iPtr != System.IntPtr.Zero)
                {
                    System.Runtime.InteropServices.Marshal.Release(iPtr);
                }
			}
		}

		/// <summary>
		/// Free the memory occupied by IMsgStore interface.
		/// </summary>
		protected override void Free()
		{
			// Every advise cookie must be unadvised before the base releases the interface,
			// because Unadvise needs a live interface.
			if (!this.disposed)
			{
				this.disposed = true;

				// Unadvise for all connections.
				for (int i = 0; i < this.connections.Count; i++)
				{
					this.mapiInterface.Unadvise((int)this.connections[i]);
				}

				// Release the MAPI interface.
				this.mapiInterface = null;
			}
			// Called outside the guard so the base runs its own disposed check, since its flag is
			// a separate field.
			base.Free();
		}

		/// <summary>
		/// Tries to cast the pointer to the object to the IMsgStore interface.
		/// </summary>
		/// <param name="unkObj">The pointer to the object will be cast to the interface.</param>
		/// <returns>True if the operations was successful.</returns>
		protected override bool CastUnknown(object unkObj)
		{
			this.mapiInterface = unkObj as IMsgStore;
            // The base CastUnknown also sets the base's IMAPIProp field, so both levels hold a
            // usable interface.
            return (this.mapiInterface != null) && base.CastUnknown(unkObj);
		}
		
		/// <summary>
		/// Gets the interface GUID.
		/// </summary>
		protected override System.Guid GetGuid()
		{
			return typeof(IMsgStore).GUID;
		}

		/// <summary>
		/// Explicit operator, that can automatically create temporary MAPIMsgStore. 
		/// You shouldn't use this operator.
		/// </summary>
		/// <param name="unk">IUnknown pointer</param>
		/// <returns>A new MAPIMsgStore object.</returns>
		public static explicit operator MAPIMsgStore(System.IntPtr unk)
		{
			return new MAPIMsgStore(unk);
		}
		
		/// <summary>
		/// Advises the IMAPIAdviseSink object about certain events affecting this object.
		/// </summary>
		/// <param name="eventMask">The types of events for which the client wants notification.</param>
		/// <param name="sink">Supplies a client-defined IMAPIAdviseSink interface that the object can call when an event occurs.</param>
		public void Advise(int eventMask, MAPIAdviseSink sink)
		{
			int cookie = 0;
			// The sink is passed in as a managed object and is called on MAPI's notification
			// thread.
			int ret = this.mapiInterface.Advise(0, System.IntPtr.Zero, eventMask, sink, out cookie);

			if (ret != 0)
			{
				throw new System.Runtime.InteropServices.COMException("The connection failed (HRESULT = " + ret.ToString("x") + ").");
			}

			// The cookie is stored so that Free can unadvise it. A failed Advise throws before
			// this point and stores nothing.
			this.connections.Add(cookie);
		}
	}
}
