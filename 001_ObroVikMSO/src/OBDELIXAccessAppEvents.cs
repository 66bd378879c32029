/*
 * Exposes four Access application events and raises them through internal Do methods that other
 * code calls. Each Do method does nothing when no handler is attached. Otherwise it calls the
 * handlers, and any exception they throw is wrapped by OBDELIXExternalException.Wrap and passed to
 * AddinModule.DoError, so it never reaches the caller.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	/// <summary>
	/// Access application-level events. Access has no event source for these: the add-in module
	/// polls it on a timer (AccessTick) and raises them.
	/// </summary>
	[DesignTimeVisible(true), ToolboxItem(false), ComVisible(false)]
	public class OBDELIXAccessAppEvents : OBDELIXBaseAppEvents
	{
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// The component joins container before InitializeComponent runs. A null container makes
		/// the Add call throw.
		/// </summary>
		public OBDELIXAccessAppEvents(System.ComponentModel.IContainer container)
		{
			container.Add(this);
			InitializeComponent();
		}

		public OBDELIXAccessAppEvents()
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
			get { return "Microsoft Access Events"; }
		}

		[Category("Application"), Description("Occurs when a database is opened in Access.")]
		public event System.EventHandler OpenDatabase;
		[Category("Application"), Description("Occurs when the open database is closed, or another one is opened in its place.")]
		public event System.EventHandler CloseDatabase;
		[Category("Application"), Description("Occurs when another object becomes active in Access, or the active object changes its state.")]
		public event OBDELIXAccessCurrentObjectChanged_EventHandler CurrentObjectChanged;
		[Category("Application"), Description("Occurs on each check of the active object that finds no change.")]
		public event System.EventHandler AccessIdle;

		#region Raising the events

		internal void DoOpenDatabase()
		{
			if (OpenDatabase != null)
			{
				// A multicast delegate stops at the first handler that throws, so the handlers
				// after it are not called for this event.
				try { OpenDatabase(this, EventArgs.Empty); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoCloseDatabase()
		{
			if (CloseDatabase != null)
			{
				try { CloseDatabase(this, EventArgs.Empty); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// The name, type and state are passed to the handlers unchanged.
		/// </summary>
		internal void DoCurrentObjectChanged(string objectName, OBDELIXAcObjectType objectType, OBDELIXAcObjectState objectState)
		{
			if (CurrentObjectChanged != null)
			{
				try { CurrentObjectChanged(this, objectName, objectType, objectState); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoAccessIdle()
		{
			if (AccessIdle != null)
			{
				try { AccessIdle(this, EventArgs.Empty); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		#endregion
	}
}
