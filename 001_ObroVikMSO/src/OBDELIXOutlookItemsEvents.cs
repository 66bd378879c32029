using System;
using System.Reflection;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	/// <summary>
	/// The events of the items of one Outlook folder: derive from it, override the Process*
	/// methods and connect it to a folder.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	public abstract class OBDELIXOutlookItemsEvents : IItemsEvents, IDisposable
	{
		private OBDELIXAddinModule module;
		private object folderObj = null;
		private object itemsObj = null;
		private UCOMIConnectionPoint connectionPoint = null;
		private int cookie = 0;

		public OBDELIXOutlookItemsEvents(OBDELIXAddinModule module)
		{
			this.module = module;
		}

		public void Dispose()
		{
			RemoveConnection();
		}

		/// <summary>The folder whose items the events come from.</summary>
		public object FolderObj
		{
			get { return folderObj; }
		}

		public bool IsConnected
		{
			get { return cookie != 0; }
		}

		/// <summary>
		/// Advises the events of the folder's Items. While connected to another folder,
		/// disconnectCurrent first removes that connection; otherwise the call fails.
		/// </summary>
		public bool ConnectTo(object folder, bool disconnectCurrent)
		{
			if (IsConnected)
			{
				if (!disconnectCurrent) return false;
				RemoveConnection();
			}
			try
			{
				itemsObj = folder.GetType().InvokeMember("Items", BindingFlags.GetProperty, null, folder, null);
				Guid iid = typeof(IItemsEvents).GUID;
				(itemsObj as UCOMIConnectionPointContainer).FindConnectionPoint(ref iid, out connectionPoint);
				if (connectionPoint != null)
					connectionPoint.Advise(this, out cookie);
			}
			catch (Exception e)
			{
				module.DoError(this, e);
			}
			if (cookie != 0)
				folderObj = folder;
			else
			{
				if (itemsObj != null)
					Globals.ReleaseComObject(itemsObj);
				itemsObj = null;
				connectionPoint = null;
			}
			return cookie != 0;
		}

		public void RemoveConnection()
		{
			try
			{
				if (cookie != 0 && connectionPoint != null)
				{
					connectionPoint.Unadvise(cookie);
					Globals.ReleaseComObject(connectionPoint);
					Globals.ReleaseComObject(itemsObj);
				}
			}
			catch { }
			finally
			{
				cookie = 0;
				connectionPoint = null;
				itemsObj = null;
				folderObj = null;
			}
		}

		public abstract void ProcessItemAdd(object Item);
		public abstract void ProcessItemChange(object Item);
		public abstract void ProcessItemRemove();

		void IItemsEvents.ItemAdd(object item)
		{
			try { ProcessItemAdd(item); }
			catch (Exception e) { module.DoError(this, OBDELIXExternalException.Wrap(e)); }
		}

		void IItemsEvents.ItemChange(object item)
		{
			try { ProcessItemChange(item); }
			catch (Exception e) { module.DoError(this, OBDELIXExternalException.Wrap(e)); }
		}

		void IItemsEvents.ItemRemove()
		{
			try { ProcessItemRemove(); }
			catch (Exception e) { module.DoError(this, OBDELIXExternalException.Wrap(e)); }
		}
	}
}
