using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Resources;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
#region OBDELIXMapPointAppEvents

/// <summary>
///  Represents the OBDELIXMapPointAppEvents component.
///	 <para>It's time saver: you don't need write code to initialize Application-level event monitoring. Just drop the appropriate component on the add-in module at design time!</para>
/// </summary>
	[ToolboxItem(false)]
	[ComVisible(false)]
	[ToolboxBitmap(typeof(OBDELIXMapPointAppEvents), "MapPoint.bmp")]
	[DesignTimeVisible(true)]
	public class OBDELIXMapPointAppEvents : OBDELIXBaseAppEvents
	{
		/// <summary>
		/// Occurs when a new map is created.
		/// </summary>
		[Category("Application"), Description("Occurs when a new map is created.")]
		public event System.EventHandler New;
		/// <summary>
		/// Occurs when a map is opened.
		/// </summary>
		[Category("Application"), Description("Occurs when a map is opened.")]
		public event System.EventHandler Open;
		/// <summary>
		/// Occurs when MapPoint is closing. The Quit event cannot be cancelled.
		/// </summary>
		[Category("Application"), Description("Occurs when MapPoint is closing. The Quit event cannot be cancelled.")]
		public event System.EventHandler Quit;
		/// <summary>
		/// Occurs immediately before the map is saved.
		/// </summary>
		[Category("Application"), Description("Occurs immediately before the map is saved.")]
		public event OBDELIXHostBeforeSave_EventHandler BeforeSave;
		/// <summary>
		/// Occurs before the map closes. If the map has been changed, this event occurs before the user is asked to save changes.
		/// </summary>
		[Category("Application"), Description("Occurs before the map closes. If the map has been changed, this event occurs before the user is asked to save changes.")]
		public event OBDELIXHostBeforeAction_EventHandler BeforeClose;

		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Required for Windows.Forms Class Composition Designer support
		/// </summary>
		/// <param name="container">The <see cref="IContainer"/> that contains the component.</param>
		public OBDELIXMapPointAppEvents(System.ComponentModel.IContainer container)
		{
			// Required for Windows.Forms Class Composition Designer support
			container.Add(this);

			InitializeComponent();
		}

		/// <summary>
		/// Required for Windows.Forms Class Composition Designer support
		/// </summary>
		public OBDELIXMapPointAppEvents()
		{
			// This call is required by the Windows.Forms Class Composition Designer.
			InitializeComponent();
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();   
		}

		#region ClassName

		/// <summary>
		/// Reports the object-model component name.
		/// </summary>
		[Browsable(false)]
		public override string ClassName
		{
			get
			{
				// Fixed display name for this event source. It is not read from the host.
				return "Microsoft MapPoint Events";
			}
		}

		#endregion

		#region Events

		/// <summary>
		/// Raised only when at least one handler is attached. A handler exception is wrapped and
		/// reported through the add-in module rather than passed back to the host.
		/// </summary>
		internal void DoNew()
		{
			if (null != New)
			{
				try
				{
					New(this, EventArgs.Empty);
				}
				catch (Exception e)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
				}
			}
		}

		internal void DoOpen()
		{
			if (null != Open)
			{
				try
				{
					Open(this, EventArgs.Empty);
				}
				catch (Exception e)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
				}
			}
		}

		/// <summary>
		/// Quit cannot be cancelled, so the handler gets plain EventArgs. A failing handler is
		/// reported and the host still closes.
		/// </summary>
		internal void DoQuit()
		{
			if (null != Quit)
			{
				try
				{
					Quit(this, EventArgs.Empty);
				}
				catch (Exception e)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
				}
			}
		}

		/// <summary>
		/// The incoming cancel flag seeds the event args, and the final value is copied back so the
		/// host sees any handler's decision. With no handlers, cancel keeps its incoming value.
		/// </summary>
		internal void DoBeforeSave(bool saveAsUI, ref bool cancel)
		{
			if (null != BeforeSave)
			{
				try
				{
					OBDELIXHostBeforeSaveEventArgs eventArgs = new OBDELIXHostBeforeSaveEventArgs(null, saveAsUI, cancel);
					BeforeSave(this, eventArgs);
					// Skipped when a handler throws, so the caller's cancel value stays unchanged
					// on failure.
					cancel = eventArgs.Cancel;
				}
				catch (Exception e)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
				}
			}  
		}

		/// <summary>
		/// Follows the same cancel round trip as DoBeforeSave. A handler that throws leaves cancel
		/// as it was passed in.
		/// </summary>
		internal void DoBeforeClose(ref bool cancel)
		{
			if (null != BeforeClose)
			{
				try
				{
					OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(null, cancel);
					BeforeClose(this, eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch (Exception e)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
				}
			}
		}

		#endregion
	}

#endregion
}
