/*
 * Exposes FrontPage application events as .NET events, with one internal Do method raising each
 * event, and only when a handler is attached. Before-events copy the host's ref flags into an
 * event-args object, let the handlers change them, and copy them back so the caller sees the
 * result. A handler's exception is wrapped by OBDELIXExternalException.Wrap and passed to
 * AddinModule.DoError rather than propagating to the caller.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	/// <summary>
	/// FrontPage application-level events. The add-in module hands the component to its FrontPage event sink, which raises
	/// these events; a handler's exception goes to the module's OnError.
	/// </summary>
	[DesignTimeVisible(true), ToolboxItem(false), ComVisible(false)]
	public class OBDELIXFrontPageAppEvents : OBDELIXBaseAppEvents
	{
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Designer constructor: it registers the component with the given container before
		/// creating its own components container.
		/// </summary>
		public OBDELIXFrontPageAppEvents(System.ComponentModel.IContainer container)
		{
			container.Add(this);
			InitializeComponent();
		}

		public OBDELIXFrontPageAppEvents()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
		}

		/// <summary>
		/// Browsable(false) keeps this fixed name out of the property grid.
		/// </summary>
		[Browsable(false)]
		public override string ClassName
		{
			get { return "Microsoft FrontPage Events"; }
		}

		/// <summary>
		/// Each event uses a delegate that fits its arguments. Active-object events pass the sender
		/// and one host object, and before-events pass an args object that carries Cancel.
		/// </summary>
		[Category("Application"), Description("Occurs when a new web is created.")]
		public event OBDELIXHostActiveObject_EventHandler OnWebNew;
		[Category("Application"), Description("Occurs when a web is opened.")]
		public event OBDELIXHostActiveObject_EventHandler OnWebOpen;
		[Category("Application"), Description("Occurs before a web is closed.")]
		public event OBDELIXHostBeforeAction_EventHandler OnWebClose;
		[Category("Application"), Description("Occurs before a web is published.")]
		public event OBDELIXFrontPageBeforePublish_EventHandler OnBeforeWebPublish;
		[Category("Application"), Description("Occurs after a web is published.")]
		public event OBDELIXFrontPageAfterAction_EventHandler OnAfterWebPublish;
		[Category("Application"), Description("Occurs when a new page is created.")]
		public event OBDELIXHostActiveObject_EventHandler OnPageNew;
		[Category("Application"), Description("Occurs when a page is opened.")]
		public event OBDELIXHostActiveObject_EventHandler OnPageOpen;
		[Category("Application"), Description("Occurs before a page is closed.")]
		public event OBDELIXHostBeforeAction_EventHandler OnPageClose;
		[Category("Application"), Description("Occurs before a page is saved.")]
		public event OBDELIXHostBeforeSave_EventHandler OnBeforePageSave;
		[Category("Application"), Description("Occurs after a page is saved.")]
		public event OBDELIXFrontPageAfterAction_EventHandler OnAfterPageSave;
		[Category("Application"), Description("Occurs when a web window is activated.")]
		public event OBDELIXHostActiveObject_EventHandler WindowActivate;
		[Category("Application"), Description("Occurs when a web window is deactivated.")]
		public event OBDELIXHostActiveObject_EventHandler WindowDeactivate;

		#region Raising the events

		internal void DoOnWebNew(object web)
		{
			// Raising an event that has no subscribers would throw a NullReferenceException, so
			// each Do method skips the call when none is attached.
			if (OnWebNew != null)
			{
				// With several handlers, an exception in one stops the later ones, because the
				// whole multicast delegate is invoked inside a single try.
				try { OnWebNew(this, web); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoOnWebOpen(object web)
		{
			if (OnWebOpen != null)
			{
				try { OnWebOpen(this, web); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoOnWebClose(object web, ref bool cancel)
		{
			if (OnWebClose != null)
			{
				try
				{
					// The args start from the host's current cancel value, so a handler sees
					// whether the close was already cancelled.
					OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(web, cancel);
					OnWebClose(this, eventArgs);
					// If a handler throws, the catch skips this copy-back, so cancel keeps the
					// value passed in even if an earlier handler had set Cancel.
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoOnBeforeWebPublish(object web, string destination, ref bool cancel)
		{
			if (OnBeforeWebPublish != null)
			{
				try
				{
					// Same copy-in, copy-back pattern as DoOnWebClose, with the publish
					// destination also given to the handlers.
					OBDELIXFrontPageBeforePublishEventArgs eventArgs = new OBDELIXFrontPageBeforePublishEventArgs(web, destination, cancel);
					OnBeforeWebPublish(this, eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// success arrives by ref but is only read here; handlers get a copy and cannot change what
		/// the caller sees.
		/// </summary>
		internal void DoOnAfterWebPublish(object web, ref bool success)
		{
			if (OnAfterWebPublish != null)
			{
				try { OnAfterWebPublish(this, web, success); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoOnPageNew(object pageWindow)
		{
			if (OnPageNew != null)
			{
				try { OnPageNew(this, pageWindow); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoOnPageOpen(object pageWindow)
		{
			if (OnPageOpen != null)
			{
				try { OnPageOpen(this, pageWindow); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoOnPageClose(object pageWindow, ref bool cancel)
		{
			if (OnPageClose != null)
			{
				try
				{
					OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(pageWindow, cancel);
					OnPageClose(this, eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoOnBeforePageSave(object pageWindow, ref bool saveAsUI, ref bool cancel)
		{
			if (OnBeforePageSave != null)
			{
				try
				{
					// SaveAsUI goes through the args the same way as cancel, so handlers can
					// change both and both are copied back.
					OBDELIXHostBeforeSaveEventArgs eventArgs = new OBDELIXHostBeforeSaveEventArgs(pageWindow, saveAsUI, cancel);
					OnBeforePageSave(this, eventArgs);
					saveAsUI = eventArgs.SaveAsUI;
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// As in DoOnAfterWebPublish, success is passed to handlers by value.
		/// </summary>
		internal void DoOnAfterPageSave(object pageWindow, ref bool success)
		{
			if (OnAfterPageSave != null)
			{
				try { OnAfterPageSave(this, pageWindow, success); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoWindowActivate(object webWindow)
		{
			if (WindowActivate != null)
			{
				try { WindowActivate(this, webWindow); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Deactivation mirrors DoWindowActivate; a handler's error is reported through DoError and
		/// does not reach the caller.
		/// </summary>
		internal void DoWindowDeactivate(object webWindow)
		{
			if (WindowDeactivate != null)
			{
				try { WindowDeactivate(this, webWindow); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		#endregion
	}
}
