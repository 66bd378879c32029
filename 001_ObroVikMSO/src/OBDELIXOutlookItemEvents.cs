/*
 * Receives one Outlook item's COM events and hands each one to an abstract Process method that a
 * subclass supplies. ConnectTo finds the item's IItemEvents_10 connection point and advises this
 * object, keeping the returned cookie. A non-zero cookie is what marks the sink as connected, and
 * RemoveConnection or Dispose unadvises and resets it. Each explicit interface method goes through
 * Run, so a handler's exception is reported through the module's DoError and does not propagate to
 * the COM caller. For cancellable events, the handler's E.Cancel is written back to the host's ref
 * flag.
 */
using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	/// <summary>
	/// The events of one Outlook item (mail, appointment, ...): derive from it, override the
	/// Process* methods and connect it to an item. A handler cancels the host's action through
	/// E.Cancel.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	public abstract class OBDELIXOutlookItemEvents : IItemEvents_10, IDisposable
	{
		/// <summary>
		/// Used here only to report errors through DoError.
		/// </summary>
		private OBDELIXAddinModule module;
		/// <summary>
		/// Set only after a successful Advise and cleared on every disconnect.
		/// </summary>
		private object itemObj = null;
		private UCOMIConnectionPoint connectionPoint = null;
		/// <summary>
		/// The cookie from Advise; 0 means not connected, and both IsConnected and RemoveConnection
		/// rely on that.
		/// </summary>
		private int cookie = 0;

		public OBDELIXOutlookItemEvents(OBDELIXAddinModule module)
		{
			this.module = module;
		}

		/// <summary>
		/// Disposing only disconnects the sink, so ConnectTo can be called on it again afterwards.
		/// </summary>
		public void Dispose()
		{
			RemoveConnection();
		}

		/// <summary>The item the events come from.</summary>
		public object ItemObj
		{
			get { return itemObj; }
		}

		public bool IsConnected
		{
			get { return cookie != 0; }
		}

		/// <summary>
		/// Advises the item's events. While connected to another item, disconnectCurrent first
		/// removes that connection; otherwise the call fails.
		/// </summary>
		public bool ConnectTo(object item, bool disconnectCurrent)
		{
			// When already connected, the call returns false unless the caller asks to drop the
			// current connection, even if the same item is passed again.
			if (IsConnected)
			{
				if (!disconnectCurrent) return false;
				RemoveConnection();
			}
			try
			{
				// If item is not a connection point container, the as-cast yields null and this
				// call throws; the error is reported, cookie stays 0, and the method returns
				// false.
				Guid iid = typeof(IItemEvents_10).GUID;
				(item as UCOMIConnectionPointContainer).FindConnectionPoint(ref iid, out connectionPoint);
				if (connectionPoint != null)
					connectionPoint.Advise(this, out cookie);
			}
			catch (Exception e)
			{
				module.DoError(this, e);
			}
			// Success is judged by the cookie alone, so the item is stored only after a real
			// Advise; on failure the connection point reference is dropped.
			if (cookie != 0)
				itemObj = item;
			else
				connectionPoint = null;
			return cookie != 0;
		}

		public void RemoveConnection()
		{
			// Errors from Unadvise or from the release are swallowed, and the finally block always
			// resets all three fields, so IsConnected is false afterwards in every case.
			try
			{
				if (cookie != 0 && connectionPoint != null)
				{
					connectionPoint.Unadvise(cookie);
					Globals.ReleaseComObject(connectionPoint);
				}
			}
			catch { }
			finally
			{
				cookie = 0;
				connectionPoint = null;
				itemObj = null;
			}
		}

		/// <summary>
		/// A subclass must implement every one of these, even for events it ignores; the ones
		/// taking E are called for events that the host lets a handler cancel.
		/// </summary>
		public abstract void ProcessOpen(OBDELIXCancelEventArgs E);
		public abstract void ProcessCustomAction(object Action, object Response, OBDELIXCancelEventArgs E);
		public abstract void ProcessCustomPropertyChange(string Name);
		public abstract void ProcessForward(object Forward, OBDELIXCancelEventArgs E);
		public abstract void ProcessClose(OBDELIXCancelEventArgs E);
		public abstract void ProcessPropertyChange(string Name);
		public abstract void ProcessRead();
		public abstract void ProcessReply(object Response, OBDELIXCancelEventArgs E);
		public abstract void ProcessReplyAll(object Response, OBDELIXCancelEventArgs E);
		public abstract void ProcessSend(OBDELIXCancelEventArgs E);
		public abstract void ProcessWrite(OBDELIXCancelEventArgs E);
		public abstract void ProcessBeforeCheckNames(OBDELIXCancelEventArgs E);
		public abstract void ProcessAttachmentAdd(object Attachment);
		public abstract void ProcessAttachmentRead(object Attachment);
		public abstract void ProcessBeforeAttachmentSave(object Attachment, OBDELIXCancelEventArgs E);
		public abstract void ProcessBeforeDelete(object Item, OBDELIXCancelEventArgs E);
		public abstract void ProcessAttachmentRemove(object Attachment);
		public abstract void ProcessBeforeAttachmentAdd(object Attachment, OBDELIXCancelEventArgs E);
		public abstract void ProcessBeforeAttachmentPreview(object Attachment, OBDELIXCancelEventArgs E);
		public abstract void ProcessBeforeAttachmentRead(object Attachment, OBDELIXCancelEventArgs E);
		public abstract void ProcessBeforeAttachmentWriteToTempFile(object Attachment, OBDELIXCancelEventArgs E);
		public abstract void ProcessUnload();
		public abstract void ProcessBeforeAutoSave(OBDELIXCancelEventArgs E);

		#region Sink

		/// <summary>
		/// The shape the cancellable events are funnelled through; the anonymous methods below
		/// capture each event's own arguments.
		/// </summary>
		private delegate void CancelHandler(OBDELIXCancelEventArgs e);

		/// <summary>Runs a handler; its Cancel goes back to the host, its error to DoError.</summary>
		private void Run(CancelHandler handler, ref bool cancel)
		{
			// E starts with the flag as the host passed it; if the handler throws, cancel keeps
			// that value, because the write-back only runs after a normal return.
			OBDELIXCancelEventArgs e = new OBDELIXCancelEventArgs();
			e.Cancel = cancel;
			try
			{
				handler(e);
				cancel = e.Cancel;
			}
			catch (Exception x)
			{
				module.DoError(this, OBDELIXExternalException.Wrap(x));
			}
		}

		private void Run(EventHandler handler)
		{
			// Used for events without a cancel flag; the anonymous methods passed in ignore the
			// sender and EventArgs.
			try { handler(this, EventArgs.Empty); }
			catch (Exception x) { module.DoError(this, OBDELIXExternalException.Wrap(x)); }
		}

		/// <summary>
		/// Each member forwards to its Process method. For example, Send with cancel false and a
		/// handler that sets E.Cancel = true hands true back to the host.
		/// </summary>
		void IItemEvents_10.Open(ref bool cancel) { Run(delegate(OBDELIXCancelEventArgs e) { ProcessOpen(e); }, ref cancel); }
		void IItemEvents_10.CustomAction(object action, object response, ref bool cancel) { Run(delegate(OBDELIXCancelEventArgs e) { ProcessCustomAction(action, response, e); }, ref cancel); }
		void IItemEvents_10.CustomPropertyChange(string name) { Run(delegate { ProcessCustomPropertyChange(name); }); }
		void IItemEvents_10.Forward(object forward, ref bool cancel) { Run(delegate(OBDELIXCancelEventArgs e) { ProcessForward(forward, e); }, ref cancel); }
		void IItemEvents_10.Close(ref bool cancel) { Run(delegate(OBDELIXCancelEventArgs e) { ProcessClose(e); }, ref cancel); }
		void IItemEvents_10.PropertyChange(string name) { Run(delegate { ProcessPropertyChange(name); }); }
		void IItemEvents_10.Read() { Run(delegate { ProcessRead(); }); }
		void IItemEvents_10.Reply(object response, ref bool cancel) { Run(delegate(OBDELIXCancelEventArgs e) { ProcessReply(response, e); }, ref cancel); }
		void IItemEvents_10.ReplyAll(object response, ref bool cancel) { Run(delegate(OBDELIXCancelEventArgs e) { ProcessReplyAll(response, e); }, ref cancel); }
		void IItemEvents_10.Send(ref bool cancel) { Run(delegate(OBDELIXCancelEventArgs e) { ProcessSend(e); }, ref cancel); }
		void IItemEvents_10.Write(ref bool cancel) { Run(delegate(OBDELIXCancelEventArgs e) { ProcessWrite(e); }, ref cancel); }
		void IItemEvents_10.BeforeCheckNames(ref bool cancel) { Run(delegate(OBDELIXCancelEventArgs e) { ProcessBeforeCheckNames(e); }, ref cancel); }
		void IItemEvents_10.AttachmentAdd(object attachment) { Run(delegate { ProcessAttachmentAdd(attachment); }); }
		void IItemEvents_10.AttachmentRead(object attachment) { Run(delegate { ProcessAttachmentRead(attachment); }); }
		void IItemEvents_10.BeforeAttachmentSave(object attachment, ref bool cancel) { Run(delegate(OBDELIXCancelEventArgs e) { ProcessBeforeAttachmentSave(attachment, e); }, ref cancel); }
		void IItemEvents_10.BeforeDelete(object item, ref bool cancel) { Run(delegate(OBDELIXCancelEventArgs e) { ProcessBeforeDelete(item, e); }, ref cancel); }
		void IItemEvents_10.AttachmentRemove(object attachment) { Run(delegate { ProcessAttachmentRemove(attachment); }); }
		void IItemEvents_10.BeforeAttachmentAdd(object attachment, ref bool cancel) { Run(delegate(OBDELIXCancelEventArgs e) { ProcessBeforeAttachmentAdd(attachment, e); }, ref cancel); }
		void IItemEvents_10.BeforeAttachmentPreview(object attachment, ref bool cancel) { Run(delegate(OBDELIXCancelEventArgs e) { ProcessBeforeAttachmentPreview(attachment, e); }, ref cancel); }
		void IItemEvents_10.BeforeAttachmentRead(object attachment, ref bool cancel) { Run(delegate(OBDELIXCancelEventArgs e) { ProcessBeforeAttachmentRead(attachment, e); }, ref cancel); }
		void IItemEvents_10.BeforeAttachmentWriteToTempFile(object attachment, ref bool cancel) { Run(delegate(OBDELIXCancelEventArgs e) { ProcessBeforeAttachmentWriteToTempFile(attachment, e); }, ref cancel); }
		/// <summary>
		/// Like the other events without a ref flag, Unload goes through the EventHandler overload,
		/// so its errors are reported but nothing flows back to the host.
		/// </summary>
		void IItemEvents_10.Unload() { Run(delegate { ProcessUnload(); }); }
		void IItemEvents_10.BeforeAutoSave(ref bool cancel) { Run(delegate(OBDELIXCancelEventArgs e) { ProcessBeforeAutoSave(e); }, ref cancel); }

		#endregion
	}
}
