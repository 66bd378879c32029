/*
 * Binds a Word document module to an open document object and raises the module's document events,
 * sending any handler exception to MainModule.DoError. ConnectTo stores the document and then
 * connects the module's controls through FindControl, which looks them up by name among the
 * document's shapes. RemoveConnection clears the controls before dropping the document.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace ObroVik.MSO
{
	/// <summary>
	/// A document module for Word: connected to the document while it is open, with the
	/// document's events.
	/// </summary>
	[ToolboxItem(false), Designer(typeof(MSFormsWordDesigner), typeof(IRootDesigner))]
	public class OBDELIXWordDocumentModule : OBDELIXDocumentModule
	{
		/// <summary>
		/// Null means the module is not connected; IsConnected and FindControl both read this
		/// field.
		/// </summary>
		private object documentObj = null;

		public OBDELIXWordDocumentModule() {}

		[Description("Occurs when a new document of the module is created.")]
		public event EventHandler DocumentNew;
		[Description("Occurs when a document of the module is opened.")]
		public event EventHandler DocumentOpen;
		[Description("Occurs before the document of the module closes.")]
		public event EventHandler DocumentClose;
		[Description("Occurs when the document of the module is synchronized with its server copy.")]
		public event EventHandler<OBDELIXSyncEventType> DocumentSync;

		[Browsable(false)]
		public object DocumentObj
		{
			get { return documentObj; }
		}

		[Browsable(false)]
		public bool IsConnected
		{
			get { return documentObj != null; }
		}

		/// <summary>Connects the module and its MS Forms controls (found among the document's shapes by name).</summary>
		internal bool ConnectTo(object document)
		{
			// A null document returns false and leaves any existing connection in place.
			if (document == null) return false;
			// An earlier connection is removed first, so its controls are cleared before the new
			// document's controls are connected.
			if (documentObj != null)
				RemoveConnection();
			documentObj = document;
			ConnectControls(new ControlFinder(FindControl));
			return true;
		}

		internal void RemoveConnection()
		{
			ClearControls();
			documentObj = null;
		}

		private object FindControl(string controlName)
		{
			// InlineShapes is searched before Shapes, so an inline control wins over a floating
			// one with the same name. Word collections are 1-based: a Count of 3 gives Item(1),
			// Item(2) and Item(3).
			foreach (string collection in new string[] { "InlineShapes", "Shapes" })
			{
				object shapes = GetProperty(documentObj, collection);
				int count = Convert.ToInt32(GetProperty(shapes, "Count"));
				for (int i = 1; i <= count; i++)
				{
					// Exceptions for a single shape are swallowed, so shapes without an OLE object
					// or a Name are skipped and the search continues.
					try
					{
						object obj = GetProperty(GetProperty(GetProperty(shapes, "Item", i), "OLEFormat"), "Object");
						if (Globals.CompareOBDELIXStrings(Convert.ToString(GetProperty(obj, "Name")), controlName))
							return obj;
					}
					catch { }
				}
			}
			// No match in either collection yields null.
			return null;
		}

		internal void DoNew() { Raise(DocumentNew); }
		internal void DoOpen() { Raise(DocumentOpen); }
		internal void DoClose() { Raise(DocumentClose); }

		internal void DoSync(OBDELIXSyncEventType syncEventType)
		{
			if (DocumentSync != null)
				try { DocumentSync(this, syncEventType); }
				catch (Exception e) { MainModule.DoError(this, OBDELIXExternalException.Wrap(e)); }
		}

		/// <summary>
		/// Shared by DoNew, DoOpen and DoClose; a handler exception is reported rather than passed
		/// to the caller.
		/// </summary>
		private void Raise(EventHandler handler)
		{
			if (handler != null)
				try { handler(this, EventArgs.Empty); }
				catch (Exception e) { MainModule.DoError(this, OBDELIXExternalException.Wrap(e)); }
		}
	}
}
