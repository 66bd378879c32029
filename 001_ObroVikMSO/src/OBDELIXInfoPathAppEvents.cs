/*
 * Exposes InfoPath application events as .NET events on a designer component. Each internal Do
 * method checks for subscribers, raises the event with this component as sender, and sends any
 * handler exception, wrapped by OBDELIXExternalException, to AddinModule.DoError, so it never
 * reaches the caller. The Before methods copy the caller's cancel flag into event args and copy
 * the handlers' result back through the ref parameter, so the caller sees a cancellation.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	/// <summary>
	/// InfoPath application-level events. The add-in module hands the component to its InfoPath event sink, which raises
	/// these events; a handler's exception goes to the module's OnError.
	/// </summary>
	[DesignTimeVisible(true), ToolboxItem(false), ComVisible(false)]
	public class OBDELIXInfoPathAppEvents : OBDELIXBaseAppEvents
	{
		/// <summary>
		/// Holds the component's own child components and is created in InitializeComponent.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Adds the component to the designer's container so it is sited and disposed with it; a
		/// null container throws before InitializeComponent runs.
		/// </summary>
		public OBDELIXInfoPathAppEvents(System.ComponentModel.IContainer container)
		{
			container.Add(this);
			InitializeComponent();
		}

		public OBDELIXInfoPathAppEvents()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
		}

		[Browsable(false)]
		public override string ClassName
		{
			// Hidden from the property grid by Browsable(false), this returns a fixed name for
			// this event class.
			get { return "Microsoft InfoPath Events"; }
		}

		[Category("Application"), Description("Occurs when a form window is activated.")]
		public event OBDELIXHostWindow_EventHandler WindowActivate;
		[Category("Application"), Description("Occurs when a form window is deactivated.")]
		public event OBDELIXHostWindow_EventHandler WindowDeactivate;
		[Category("Application"), Description("Occurs when a form window is resized.")]
		public event OBDELIXHostWindow_EventHandler WindowSize;
		[Category("Application"), Description("Occurs before a form is closed.")]
		public event OBDELIXHostBeforeAction_EventHandler XDocumentBeforeClose;
		[Category("Application"), Description("Occurs before a form is printed.")]
		public event OBDELIXHostBeforeAction_EventHandler XDocumentBeforePrint;
		[Category("Application"), Description("Occurs before a form is saved.")]
		public event OBDELIXHostBeforeAction_EventHandler XDocumentBeforeSave;
		[Category("Application"), Description("Occurs when a new form is created.")]
		public event OBDELIXHostActiveObject_EventHandler NewXDocument;
		[Category("Application"), Description("Occurs when a form is opened.")]
		public event OBDELIXHostActiveObject_EventHandler XDocumentOpen;
		[Category("Application"), Description("Occurs when the active form changes.")]
		public event System.EventHandler XDocumentChange;
		[Category("Application"), Description("Occurs when InfoPath quits.")]
		public event System.EventHandler Quit;

		#region Raising the events

		internal void DoWindowActivate(object document, object window)
		{
			// With no handler attached, the null check skips the try and the wrapping entirely;
			// every Do method here follows this pattern.
			if (WindowActivate != null)
			{
				// If one handler throws, the handlers after it in the multicast list are not
				// called; the exception is reported through DoError and not rethrown.
				try { WindowActivate(this, document, window); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoWindowDeactivate(object document, object window)
		{
			if (WindowDeactivate != null)
			{
				try { WindowDeactivate(this, document, window); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoWindowSize(object document, object window)
		{
			if (WindowSize != null)
			{
				try { WindowSize(this, document, window); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoXDocumentBeforeClose(object document, ref bool cancel)
		{
			if (XDocumentBeforeClose != null)
			{
				try
				{
					// The args start from the caller's cancel value, so a flag the host already
					// set stays set unless a handler clears it.
					OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(document, cancel);
					XDocumentBeforeClose(this, eventArgs);
					// This copy happens only after all handlers return normally; if a handler
					// throws, the catch skips it and cancel keeps its incoming value, even when an
					// earlier handler had set Cancel.
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoXDocumentBeforePrint(object document, ref bool cancel)
		{
			if (XDocumentBeforePrint != null)
			{
				try
				{
					OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(document, cancel);
					XDocumentBeforePrint(this, eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoXDocumentBeforeSave(object document, ref bool cancel)
		{
			if (XDocumentBeforeSave != null)
			{
				try
				{
					OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(document, cancel);
					XDocumentBeforeSave(this, eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoNewXDocument(object document)
		{
			if (NewXDocument != null)
			{
				try { NewXDocument(this, document); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoXDocumentOpen(object document)
		{
			if (XDocumentOpen != null)
			{
				try { XDocumentOpen(this, document); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoXDocumentChange()
		{
			if (XDocumentChange != null)
			{
				// Events typed as EventHandler get EventArgs.Empty, because they carry no host
				// object.
				try { XDocumentChange(this, EventArgs.Empty); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoQuit()
		{
			if (Quit != null)
			{
				try { Quit(this, EventArgs.Empty); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		#endregion
	}
}
