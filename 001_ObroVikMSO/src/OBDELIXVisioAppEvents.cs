using System;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using System.Drawing;
using SConvert = System.Convert;

namespace ObroVik.MSO
{
	/// <summary>
	///  Represents the Microsoft Visio application events associated with your code at design time,
	///  entry points into the Microsoft Visio object model. OBDELIXVisioAppEvents is a component
	///  , which you can drag'n'drop to the your Add-in Designer surface.
	/// </summary>
	[ToolboxItem(false)]
	[DesignTimeVisible(true)]
	[ToolboxBitmap(typeof(OBDELIXVisioAppEvents), "Visio.bmp")]
	[System.Runtime.InteropServices.ComVisible(false)]
	public class OBDELIXVisioAppEvents : OBDELIXBaseAppEvents
	{
		/// <summary>
		/// Occurs after a Microsoft Office Visio instance becomes active.
		/// </summary>
		[Category("Application")]
		[Description("Occurs after a Microsoft Office Visio instance becomes active.")]
		public event OBDELIXHostActiveObject_EventHandler AppActivated;
		/// <summary>
		/// Occurs after a Microsoft Office Visio instance becomes inactive. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after a Microsoft Office Visio instance becomes inactive.")]
		public event OBDELIXHostActiveObject_EventHandler AppDeactivated;
		/// <summary>
		/// Occurs after a Microsoft Office Visio instance becomes active. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after a Microsoft Office Visio instance becomes active.")]
		public event OBDELIXHostActiveObject_EventHandler AppObjActivated;
		/// <summary>
		/// Occurs after a Microsoft Office Visio instance becomes inactive. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after a Microsoft Office Visio instance becomes inactive.")]
		public event OBDELIXHostActiveObject_EventHandler AppObjDeactivated;
		/// <summary>
		/// Occurs before a Microsoft Office Visio instance terminates. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before a Microsoft Office Visio instance terminates.")]
		public event OBDELIXHostActiveObject_EventHandler BeforeQuit;
		/// <summary>
		/// Occurs before a Microsoft Office Visio instance enters a modal state. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before a Microsoft Office Visio instance enters a modal state.")]
		public event OBDELIXHostActiveObject_EventHandler BeforeModal;
		/// <summary>
		/// Occurs after the Microsoft Office Visio instance leaves a modal state. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after the Microsoft Office Visio instance leaves a modal state.")]
		public event OBDELIXHostActiveObject_EventHandler AfterModal;
		/// <summary>
		/// Occurs after a window is opened. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after a window is opened.")]
		public event OBDELIXHostActiveObject_EventHandler WindowOpened;
		/// <summary>
		/// Occurs after a set of shapes selected in a window changes.
		/// </summary>
		[Category("Application")]
		[Description("Occurs after a set of shapes selected in a window changes.")]
		public event OBDELIXHostActiveObject_EventHandler SelectionChanged;
		/// <summary>
		/// Occurs before a window is closed. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before a window is closed.")]
		public event OBDELIXHostActiveObject_EventHandler BeforeWindowClosed;
		/// <summary>
		/// Occurs after the active window changes in a Microsoft Office Visio instance. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after the active window changes in a Microsoft Office Visio instance.")]
		public event OBDELIXHostActiveObject_EventHandler WindowActivated;
		/// <summary>
		/// Occurs before the shapes in the selection of a window are deleted. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before the shapes in the selection of a window are deleted.")]
		public event OBDELIXHostActiveObject_EventHandler BeforeWindowSelDelete;
		/// <summary>
		/// Occurs before a window is about to show a different page.
		/// </summary>
		[Category("Application")]
		[Description("Occurs before a window is about to show a different page.")]
		public event OBDELIXHostActiveObject_EventHandler BeforeWindowPageTurn;
		/// <summary>
		/// Occurs after a window shows a different page. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after a window shows a different page.")]
		public event OBDELIXHostActiveObject_EventHandler WindowTurnedToPage;
		/// <summary>
		/// Occurs after a document is opened. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after a document is opened.")]
		public event OBDELIXHostActiveObject_EventHandler DocumentOpened;
		/// <summary>
		/// Occurs after a document is created. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after a document is created.")]
		public event OBDELIXHostActiveObject_EventHandler DocumentCreated;
		/// <summary>
		/// Occurs after a document is saved. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after a document is saved.")]
		public event OBDELIXHostActiveObject_EventHandler DocumentSaved;
		/// <summary>
		/// Occurs after a document is saved by using the Save As command. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after a document is saved by using the Save As command.")]
		public event OBDELIXHostActiveObject_EventHandler DocumentSavedAs;
		/// <summary>
		/// Occurs after certain properties of a document are changed. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after certain properties of a document are changed.")]
		public event OBDELIXHostActiveObject_EventHandler DocumentChanged;
		/// <summary>
		/// Occurs before a document is closed. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before a document is closed.")]
		public event OBDELIXHostActiveObject_EventHandler BeforeDocumentClose;
		/// <summary>
		/// Occurs after a new style is added to a document. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after a new style is added to a document.")]
		public event OBDELIXHostActiveObject_EventHandler StyleAdded;
		/// <summary>
		/// Occurs after the name of a style is changed or a change to the style propagates to objects to which the style is applied. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after the name of a style is changed or a change to the style propagates to objects to which the style is applied.")]
		public event OBDELIXHostActiveObject_EventHandler StyleChanged;
		/// <summary>
		/// Occurs before a style is deleted. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before a style is deleted.")]
		public event OBDELIXHostActiveObject_EventHandler BeforeStyleDelete;
		/// <summary>
		/// Occurs after a new master is added to a document. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after a new master is added to a document.")]
		public event OBDELIXHostActiveObject_EventHandler MasterAdded;
		/// <summary>
		/// Occurs after properties of a master are changed and propagated to its instances. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after properties of a master are changed and propagated to its instances.")]
		public event OBDELIXHostActiveObject_EventHandler MasterChanged;
		/// <summary>
		/// Occurs before a master is deleted from a document. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before a master is deleted from a document.")]
		public event OBDELIXHostActiveObject_EventHandler BeforeMasterDelete;
		/// <summary>
		/// Occurs after a new page is added to a document. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after a new page is added to a document.")]
		public event OBDELIXHostActiveObject_EventHandler PageAdded;
		/// <summary>
		/// Occurs after the name of a page, the background page associated with a page, or the page type (foreground or background) changes. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after the name of a page, the background page associated with a page, or the page type (foreground or background) changes.")]
		public event OBDELIXHostActiveObject_EventHandler PageChanged;
		/// <summary>
		/// Occurs before a page is deleted. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before a page is deleted.")]
		public event OBDELIXHostActiveObject_EventHandler BeforePageDelete;
		/// <summary>
		/// Occurs after one or more shapes are added to a document. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after one or more shapes are added to a document.")]
		public event OBDELIXHostActiveObject_EventHandler ShapeAdded;
		/// <summary>
		/// Occurs before selected objects are deleted. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before selected objects are deleted.")]
		public event OBDELIXHostActiveObject_EventHandler BeforeSelectionDelete;
		/// <summary>
		/// Occurs after a property of a shape that is not stored in a cell is changed in a document. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after a property of a shape that is not stored in a cell is changed in a document.")]
		public event OBDELIXHostActiveObject_EventHandler ShapeChanged;
		/// <summary>
		/// Occurs after one or more shapes are added to a document. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after one or more shapes are added to a document.")]
		public event OBDELIXHostActiveObject_EventHandler SelectionAdded;
		/// <summary>
		/// Occurs before a shape is deleted. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before a shape is deleted.")]
		public event OBDELIXHostActiveObject_EventHandler BeforeShapeDelete;
		/// <summary>
		/// Occurs after the text of a shape is changed in a document. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after the text of a shape is changed in a document.")]
		public event OBDELIXHostActiveObject_EventHandler TextChanged;
		/// <summary>
		/// Occurs after the value changes in a cell in a document. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after the value changes in a cell in a document.")]
		public event OBDELIXHostActiveObject_EventHandler CellChanged;
		/// <summary>
		/// Caused by calling the QueueMarkerEvent method. 
		/// </summary>
		[Category("Application")]
		[Description("Caused by calling the QueueMarkerEvent method.")]
		public event OBDELIXVisioMarker_EventHandler MarkerEvent;
		/// <summary>
		/// Occurs after the Microsoft Ofice Visio instance flushes its event queue. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after the Microsoft Ofice Visio instance flushes its event queue.")]
		public event OBDELIXHostActiveObject_EventHandler NoEventsPending;
		/// <summary>
		/// Occurs after the application empties its message queue. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after the application empties its message queue.")]
		public event OBDELIXHostActiveObject_EventHandler VisioIsIdle;
		/// <summary>
		/// Occurs before the Microsoft Office Visio instance is forced to flush its event queue. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before the Microsoft Office Visio instance is forced to flush its event queue.")]
		public event OBDELIXHostActiveObject_EventHandler MustFlushScopeBeginning;
		/// <summary>
		/// Occurs after the Microsoft Office Visio instance forces a flush of its event queue. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after the Microsoft Office Visio instance forces a flush of its event queue.")]
		public event OBDELIXHostActiveObject_EventHandler MustFlushScopeEnded;
		/// <summary>
		/// Occurs after a document enters run mode. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after a document enters run mode.")]
		public event OBDELIXHostActiveObject_EventHandler RunModeEntered;
		/// <summary>
		/// Occurs before a document enters design mode. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before a document enters design mode.")]
		public event OBDELIXHostActiveObject_EventHandler DesignModeEntered;
		/// <summary>
		/// Occurs before a document is saved. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before a document is saved.")]
		public event OBDELIXHostActiveObject_EventHandler BeforeDocumentSave;
		/// <summary>
		/// Occurs just before a document is saved using the Save As command. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs just before a document is saved using the Save As command.")]
		public event OBDELIXHostActiveObject_EventHandler BeforeDocumentSaveAs;
		/// <summary>
		/// Occurs after a formula changes in a cell in the object that receives the event. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after a formula changes in a cell in the object that receives the event.")]
		public event OBDELIXHostActiveObject_EventHandler FormulaChanged;
		/// <summary>
		/// Occurs after connections have been established between shapes. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after connections have been established between shapes.")]
		public event OBDELIXHostActiveObject_EventHandler ConnectionsAdded;
		/// <summary>
		/// Occurs after connections between shapes have been removed. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after connections between shapes have been removed.")]
		public event OBDELIXHostActiveObject_EventHandler ConnectionsDeleted;
		/// <summary>
		/// Queued when an internal command begins, or when an Automation client opens a scope by using the BeginUndoScope method. 
		/// </summary>
		[Category("Application")]
		[Description("Queued when an internal command begins, or when an Automation client opens a scope by using the BeginUndoScope method.")]
		public event OBDELIXVisioEnterScope_EventHandler EnterScope;
		/// <summary>
		/// Queued when an internal command ends, or when an Automation client exits a scope using the EndUndoScope method.
		/// </summary>
		[Category("Application")]
		[Description("Queued when an internal command ends, or when an Automation client exits a scope using the EndUndoScope method.")]
		public event OBDELIXVisioExitScope_EventHandler ExitScope;
		/// <summary>
		/// Occurs before the Visio application terminates in response to a user action in the interface. 
		/// If any event handler returns True, the operation is canceled. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before the application terminates in response to a user action in the interface. If any event handler returns True, the operation is canceled.")]
		public event OBDELIXHostBeforeAction_EventHandler QueryCancelQuit;
		/// <summary>
		/// Occurs after an event handler has returned True (cancel) to a QueryCancelQuit event. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after an event handler has returned True (cancel) to a QueryCancelQuit event.")]
		public event OBDELIXHostActiveObject_EventHandler QuitCanceled;
		/// <summary>
		/// Occurs when the size or position of a window changes. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs when the size or position of a window changes.")]
		public event OBDELIXHostActiveObject_EventHandler WindowChanged;
		/// <summary>
		/// Occurs when the zoom level or scroll position of a drawing window changes. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs when the zoom level or scroll position of a drawing window changes.")]
		public event OBDELIXHostActiveObject_EventHandler ViewChanged;
		/// <summary>
		/// Occurs before the Visio application closes a window in response to a user action in the interface. 
		/// If any event handler returns True, the operation is canceled. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before the application closes a window in response to a user action in the interface. If any event handler returns True, the operation is canceled.")]
		public event OBDELIXHostBeforeAction_EventHandler QueryCancelWindowClose;
		/// <summary>
		/// Occurs after an event handler has returned True (cancel) to a QueryCancelWindowClose event.
		/// </summary>
		[Category("Application")]
		[Description("Occurs after an event handler has returned True (cancel) to a QueryCancelWindowClose event.")]
		public event OBDELIXHostActiveObject_EventHandler WindowCloseCanceled;
		/// <summary>
		/// Occurs before the Visio application closes a document in response to a user action in the interface. 
		/// If any event handler returns True, the operation is canceled. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before the application closes a document in response to a user action in the interface. If any event handler returns True, the operation is canceled.")]
		public event OBDELIXHostBeforeAction_EventHandler QueryCancelDocumentClose;
		/// <summary>
		/// Occurs after an event handler has returned True (cancel) to a QueryCancelDocumentClose event.
		/// </summary>
		[Category("Application")]
		[Description("Occurs after an event handler has returned True (cancel) to a QueryCancelDocumentClose event.")]
		public event OBDELIXHostActiveObject_EventHandler DocumentCloseCanceled;
		/// <summary>
		/// Occurs before the Visio application deletes a style in response to a user action in the interface. 
		/// If any event handler returns True, the operation is canceled. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before the application deletes a style in response to a user action in the interface. If any event handler returns True, the operation is canceled.")]
		public event OBDELIXHostBeforeAction_EventHandler QueryCancelStyleDelete;
		/// <summary>
		/// Occurs after an event handler has returned True (cancel) to a QueryCancelStyleDelete event.
		/// </summary>
		[Category("Application")]
		[Description("Occurs after an event handler has returned True (cancel) to a QueryCancelStyleDelete event.")]
		public event OBDELIXHostActiveObject_EventHandler StyleDeleteCanceled;
		/// <summary>
		/// Occurs before the Visio application deletes a master in response to a user action in the interface. 
		/// If any event handler returns True, the operation is canceled. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before the application deletes a master in response to a user action in the interface. If any event handler returns True, the operation is canceled.")]
		public event OBDELIXHostBeforeAction_EventHandler QueryCancelMasterDelete;
		/// <summary>
		/// Occurs after an event handler has returned True (cancel) to a QueryCancelMasterDelete event.
		/// </summary>
		[Category("Application")]
		[Description("Occurs after an event handler has returned True (cancel) to a QueryCancelMasterDelete event.")]
		public event OBDELIXHostActiveObject_EventHandler MasterDeleteCanceled;
		/// <summary>
		/// Occurs before the Visio application deletes a page in response to a user action in the interface. 
		/// If any event handler returns True, the operation is canceled. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before the application deletes a page in response to a user action in the interface. If any event handler returns True, the operation is canceled.")]
		public event OBDELIXHostBeforeAction_EventHandler QueryCancelPageDelete;
		/// <summary>
		/// Occurs after an event handler has returned True (cancel) to a QueryCancelPageDelete event.
		/// </summary>
		[Category("Application")]
		[Description("Occurs after an event handler has returned True (cancel) to a QueryCancelPageDelete event.")]
		public event OBDELIXHostActiveObject_EventHandler PageDeleteCanceled;
		/// <summary>
		/// Occurs after shapes are grouped or a group is ungrouped. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after shapes are grouped or a group is ungrouped.")]
		public event OBDELIXHostActiveObject_EventHandler ShapeParentChanged;
		/// <summary>
		/// Occurs before a shape is opened for text editing in the user interface. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before a shape is opened for text editing in the user interface.")]
		public event OBDELIXHostActiveObject_EventHandler BeforeShapeTextEdit;
		/// <summary>
		/// Occurs after a shape is no longer open for interactive text editing. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs after a shape is no longer open for interactive text editing.")]
		public event OBDELIXHostActiveObject_EventHandler ShapeExitedTextEdit;
		/// <summary>
		/// Occurs before the Visio application deletes a selection of shapes in response to a user action in the interface. 
		/// If any event handler returns True, the operation is canceled. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before the application deletes a selection of shapes in response to a user action in the interface. If any event handler returns True, the operation is canceled.")]
		public event OBDELIXHostBeforeAction_EventHandler QueryCancelSelectionDelete;
		/// <summary>
		/// Occurs before the Visio application deletes a selection of shapes in response to a user action in the interface. 
		/// If any event handler returns True, the operation is canceled. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before the application deletes a selection of shapes in response to a user action in the interface. If any event handler returns True, the operation is canceled.")]
		public event OBDELIXHostActiveObject_EventHandler SelectionDeleteCanceled;
		/// <summary>
		/// Occurs before the Visio application ungroups a selection of shapes in response to a user action in the interface. 
		/// If any event handler returns True, the operation is canceled. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before the application ungroups a selection of shapes in response to a user action in the interface. If any event handler returns True, the operation is canceled.")]
		public event OBDELIXHostBeforeAction_EventHandler QueryCancelUngroup;
		/// <summary>
		/// Occurs after an event handler has returned True (cancel) to a QueryCancelUngroup event.
		/// </summary>
		[Category("Application")]
		[Description("Occurs after an event handler has returned True (cancel) to a QueryCancelUngroup event.")]
		public event OBDELIXHostActiveObject_EventHandler UngroupCanceled;
		/// <summary>
		/// Occurs before the Visio application converts a selection of shapes to a group in response to a user action in the interface. 
		/// If any event handler returns True, the operation is canceled. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before the application converts a selection of shapes to a group in response to a user action in the interface. If any event handler returns True, the operation is canceled.")]
		public event OBDELIXHostBeforeAction_EventHandler QueryCancelConvertToGroup;
		/// <summary>
		/// Occurs after an event handler has returned True (cancel) to a QueryCancelConvertToGroup event.
		/// </summary>
		[Category("Application")]
		[Description("Occurs after an event handler has returned True (cancel) to a QueryCancelConvertToGroup event.")]
		public event OBDELIXHostActiveObject_EventHandler ConvertToGroupCanceled;
		/// <summary>
		/// Occurs before the operating system enters a suspended state. 
		/// If any event handler returns True, the Visio instance will deny the operating system's request. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before the operating system enters a suspended state. If any event handler returns True, the Microsoft Office Visio instance will deny the operating system's request.")]
		public event OBDELIXHostBeforeAction_EventHandler QueryCancelSuspend;
		/// <summary>
		/// Occurs after an event handler has returned True (cancel) to a QueryCancelSuspend event.
		/// </summary>
		[Category("Application")]
		[Description("Occurs after an event handler has returned True (cancel) to a QueryCancelSuspend event.")]
		public event OBDELIXHostActiveObject_EventHandler SuspendCanceled;
		/// <summary>
		/// Occurs before the operating system enters a suspended state. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs before the operating system enters a suspended state.")]
		public event OBDELIXHostActiveObject_EventHandler BeforeSuspend;
		/// <summary>
		/// Occurs when the operating system resumes normal operation after having been suspended. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs when the operating system resumes normal operation after having been suspended.")]
		public event OBDELIXHostActiveObject_EventHandler AfterResume;
		/// <summary>
		/// Occurs when Visio receives a keystroke message from Microsoft Windows that is targeted at an add-on window or child of an add-on window. 
		/// </summary>
		[Category("Application")]
		[Description("Occurs when Microsoft Office Visio receives a keystroke message from Microsoft Windows that is targeted at an add-on window or child of an add-on window.")]
		public event OBDELIXHostBeforeAction_EventHandler OnKeystrokeMessageForAddon;
		/// <summary>
		/// This container is created in InitializeComponent and is separate from any container
		/// passed to the constructor.
		/// </summary>
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Initializes a new instance of the OBDELIXVisioAppEvents class with the specified container.
		/// </summary>
		/// <param name="container">An object that implements the IContainer interface to which to add the new OBDELIXVisioAppEvents instance.</param>
		public OBDELIXVisioAppEvents(System.ComponentModel.IContainer container)
		{
			// Adding to the container first means the container's disposal also covers this
			// component. A null container throws here, before InitializeComponent runs.
			container.Add(this);
			// This runs after registration so the internal components container exists no matter
			// which constructor is used.
			InitializeComponent();
		}
		/// <summary>
		/// Initializes a new instance of the OBDELIXVisioAppEvents class.
		/// </summary>
		public OBDELIXVisioAppEvents()
		{
			// The parameterless form skips container registration, so the owner is responsible for
			// disposing this instance.
			InitializeComponent();
		}

		#region Component Designer generated code
		/// <summary>
		/// This only creates the internal container. The event fields need no setup because they
		/// stay null until something subscribes.
		/// </summary>
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
		}
		#endregion

		/// <summary>
		/// Hidden from the property grid so the fixed display name is not shown as an editable
		/// design-time property.
		/// </summary>
		[Browsable(false)]
		public override string ClassName
		{
			// This is a constant label for this event source and does not depend on any host
			// instance.
			get { return "Microsoft Visio Events"; }
		}

		#region Call Events

		#region events
		/// <summary>
		/// Each Do* method forwards one host notification. The null check skips the call when
		/// nothing is subscribed, and the try/catch keeps handler failures from reaching the
		/// caller.
		/// </summary>
		internal void DoAppActivated(object app)
		{
			if (AppActivated != null)
			{
				try
				{
					AppActivated(this, app);
				}
				catch (System.Exception ex)
				{
					// The exception is wrapped before reporting, so the add-in module receives
					// handler errors in one common form.
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoAppDeactivated(object app)
		{
			if (AppDeactivated != null)
			{
				try
				{
					AppDeactivated(this, app);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoAppObjActivated(object app)
		{
			if (AppObjActivated != null)
			{
				try
				{
					AppObjActivated(this, app);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoAppObjDeactivated(object app)
		{
			if (AppObjDeactivated != null)
			{
				try
				{
					AppObjDeactivated(this, app);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoBeforeQuit(object app)
		{
			if (BeforeQuit != null)
			{
				try
				{
					BeforeQuit(this, app);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoBeforeModal(object app)
		{
			if (BeforeModal != null)
			{
				try
				{
					BeforeModal(this, app);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoAfterModal(object app)
		{
			if (AfterModal != null)
			{
				try
				{
					AfterModal(this, app);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoWindowOpened(object window)
		{
			if (WindowOpened != null)
			{
				try
				{
					WindowOpened(this, window);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoSelectionChanged(object window)
		{
			if (SelectionChanged != null)
			{
				try
				{
					SelectionChanged(this, window);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoBeforeWindowClosed(object window)
		{
			if (BeforeWindowClosed != null)
			{
				try
				{
					BeforeWindowClosed(this, window);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoWindowActivated(object window)
		{
			if (WindowActivated != null)
			{
				try
				{
					WindowActivated(this, window);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoBeforeWindowSelDelete(object window)
		{
			if (BeforeWindowSelDelete != null)
			{
				try
				{
					BeforeWindowSelDelete(this, window);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoBeforeWindowPageTurn(object window)
		{
			if (BeforeWindowPageTurn != null)
			{
				try
				{
					BeforeWindowPageTurn(this, window);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoWindowTurnedToPage(object window)
		{
			if (WindowTurnedToPage != null)
			{
				try
				{
					WindowTurnedToPage(this, window);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoDocumentOpened(object doc)
		{
			if (DocumentOpened != null)
			{
				try
				{
					DocumentOpened(this, doc);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoDocumentCreated(object doc)
		{
			if (DocumentCreated != null)
			{
				try
				{
					DocumentCreated(this, doc);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoDocumentSaved(object doc)
		{
			if (DocumentSaved != null)
			{
				try
				{
					DocumentSaved(this, doc);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoDocumentSavedAs(object doc)
		{
			if (DocumentSavedAs != null)
			{
				try
				{
					DocumentSavedAs(this, doc);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoDocumentChanged(object doc)
		{
			if (DocumentChanged != null)
			{
				try
				{
					DocumentChanged(this, doc);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoBeforeDocumentClose(object doc)
		{
			if (BeforeDocumentClose != null)
			{
				try
				{
					BeforeDocumentClose(this, doc);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoStyleAdded(object style)
		{
			if (StyleAdded != null)
			{
				try
				{
					StyleAdded(this, style);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoStyleChanged(object style)
		{
			if (StyleChanged != null)
			{
				try
				{
					StyleChanged(this, style);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoBeforeStyleDelete(object style)
		{
			if (BeforeStyleDelete != null)
			{
				try
				{
					BeforeStyleDelete(this, style);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoMasterAdded(object master)
		{
			if (MasterAdded != null)
			{
				try
				{
					MasterAdded(this, master);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoMasterChanged(object master)
		{
			if (MasterChanged != null)
			{
				try
				{
					MasterChanged(this, master);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoBeforeMasterDelete(object master)
		{
			if (BeforeMasterDelete != null)
			{
				try
				{
					BeforeMasterDelete(this, master);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoPageAdded(object page)
		{
			if (PageAdded != null)
			{
				try
				{
					PageAdded(this, page);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoPageChanged(object page)
		{
			if (PageChanged != null)
			{
				try
				{
					PageChanged(this, page);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoBeforePageDelete(object page)
		{
			if (BeforePageDelete != null)
			{
				try
				{
					BeforePageDelete(this, page);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoShapeAdded(object shape)
		{
			if (ShapeAdded != null)
			{
				try
				{
					ShapeAdded(this, shape);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoBeforeSelectionDelete(object selection)
		{
			if (BeforeSelectionDelete != null)
			{
				try
				{
					BeforeSelectionDelete(this, selection);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoShapeChanged(object shape)
		{
			if (ShapeChanged != null)
			{
				try
				{
					ShapeChanged(this, shape);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoSelectionAdded(object selection)
		{
			if (SelectionAdded != null)
			{
				try
				{
					SelectionAdded(this, selection);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoBeforeShapeDelete(object shape)
		{
			if (BeforeShapeDelete != null)
			{
				try
				{
					BeforeShapeDelete(this, shape);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoTextChanged(object shape)
		{
			if (TextChanged != null)
			{
				try
				{
					TextChanged(this, shape);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoCellChanged(object cell)
		{
			if (CellChanged != null)
			{
				try
				{
					CellChanged(this, cell);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		/// <summary>
		/// The sequence number and context string are passed to subscribers unchanged. Nothing here
		/// checks whether the context string is null or empty.
		/// </summary>
		internal void DoMarkerEvent(object app, long sequenceNum, string contextString)
		{
			if (MarkerEvent != null)
			{
				try
				{
					MarkerEvent(this, app, sequenceNum, contextString);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoNoEventsPending(object app)
		{
			if (NoEventsPending != null)
			{
				try
				{
					NoEventsPending(this, app);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoVisioIsIdle(object app)
		{
			if (VisioIsIdle != null)
			{
				try
				{
					VisioIsIdle(this, app);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoMustFlushScopeBeginning(object app)
		{
			if (MustFlushScopeBeginning != null)
			{
				try
				{
					MustFlushScopeBeginning(this, app);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoMustFlushScopeEnded(object app)
		{
			if (MustFlushScopeEnded != null)
			{
				try
				{
					MustFlushScopeEnded(this, app);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoRunModeEntered(object doc)
		{
			if (RunModeEntered != null)
			{
				try
				{
					RunModeEntered(this, doc);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoDesignModeEntered(object doc)
		{
			if (DesignModeEntered != null)
			{
				try
				{
					DesignModeEntered(this, doc);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoBeforeDocumentSave(object doc)
		{
			if (BeforeDocumentSave != null)
			{
				try
				{
					BeforeDocumentSave(this, doc);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoBeforeDocumentSaveAs(object doc)
		{
			if (BeforeDocumentSaveAs != null)
			{
				try
				{
					BeforeDocumentSaveAs(this, doc);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoFormulaChanged(object cell)
		{
			if (FormulaChanged != null)
			{
				try
				{
					FormulaChanged(this, cell);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoConnectionsAdded(object connects)
		{
			if (ConnectionsAdded != null)
			{
				try
				{
					ConnectionsAdded(this, connects);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoConnectionsDeleted(object connects)
		{
			if (ConnectionsDeleted != null)
			{
				try
				{
					ConnectionsDeleted(this, connects);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		/// <summary>
		/// The scope ID and description are forwarded exactly as received, so subscribers can pair
		/// this with the matching ExitScope by nScopeID.
		/// </summary>
		internal void DoEnterScope(object app, long nScopeID, string bstrDescription)
		{
			if (EnterScope != null)
			{
				try
				{
					EnterScope(this, app, nScopeID, bstrDescription);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		/// <summary>
		/// bErrOrCancelled is forwarded unchanged. The extra flag is what distinguishes this call
		/// from EnterScope.
		/// </summary>
		internal void DoExitScope(object app, long nScopeID, string bstrDescription, bool bErrOrCancelled)
		{
			if (ExitScope != null)
			{
				try
				{
					ExitScope(this, app, nScopeID, bstrDescription, bErrOrCancelled);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoQueryCancelQuit(object app, ref bool lpboolRet)
		{
			// With no subscribers the ref flag is left untouched, so the host gets back exactly
			// the value it passed in.
			if (QueryCancelQuit != null)
			{
				try
				{
					// The args are seeded with the incoming lpboolRet, so handlers see any cancel
					// decision already made before this call and can keep or clear it.
					OBDELIXHostBeforeActionEventArgs ev = new OBDELIXHostBeforeActionEventArgs(app, lpboolRet);
					// Every subscriber in the invocation list gets the same args object, so the
					// last handler to set Cancel decides the result. A later handler can undo an
					// earlier handler's cancel.
					QueryCancelQuit(this, ev);
					// This is written back only when all handlers return normally. If a handler
					// throws, control jumps to the catch, and lpboolRet keeps the value it had on
					// entry.
					lpboolRet = ev.Cancel;
				}
				catch (System.Exception ex)
				{
					// A throwing handler stops the remaining subscribers from running. The error
					// goes to the add-in module instead of propagating back into the host's
					// notification call.
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		/// <summary>
		/// This is an ordinary notification with no return value. It cannot reverse a cancel
		/// already decided in DoQueryCancelQuit.
		/// </summary>
		internal void DoQuitCanceled(object app)
		{
			if (QuitCanceled != null)
			{
				try
				{
					QuitCanceled(this, app);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoWindowChanged(object window)
		{
			if (WindowChanged != null)
			{
				try
				{
					WindowChanged(this, window);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoViewChanged(object window)
		{
			if (ViewChanged != null)
			{
				try
				{
					ViewChanged(this, window);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoQueryCancelWindowClose(object window, ref bool lpboolRet)
		{
			if (QueryCancelWindowClose != null)
			{
				try
				{
					// Same cancel pattern as QueryCancelQuit: seed from lpboolRet, let the
					// handlers share one args object, and copy Cancel back only on success.
					OBDELIXHostBeforeActionEventArgs ev = new OBDELIXHostBeforeActionEventArgs(window, lpboolRet);
					QueryCancelWindowClose(this, ev);
					lpboolRet = ev.Cancel;
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoWindowCloseCanceled(object window)
		{
			if (WindowCloseCanceled != null)
			{
				try
				{
					WindowCloseCanceled(this, window);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoQueryCancelDocumentClose(object doc, ref bool lpboolRet)
		{
			if (QueryCancelDocumentClose != null)
			{
				try
				{
					// Same cancel pattern as QueryCancelQuit. A handler exception leaves the
					// incoming decision in place.
					OBDELIXHostBeforeActionEventArgs ev = new OBDELIXHostBeforeActionEventArgs(doc, lpboolRet);
					QueryCancelDocumentClose(this, ev);
					lpboolRet = ev.Cancel;
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoDocumentCloseCanceled(object doc)
		{
			if (DocumentCloseCanceled != null)
			{
				try
				{
					DocumentCloseCanceled(this, doc);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoQueryCancelStyleDelete(object style, ref bool lpboolRet)
		{
			if (QueryCancelStyleDelete != null)
			{
				try
				{
					// Same cancel pattern as QueryCancelQuit, here with the style as the args'
					// object.
					OBDELIXHostBeforeActionEventArgs ev = new OBDELIXHostBeforeActionEventArgs(style, lpboolRet);
					QueryCancelStyleDelete(this, ev);
					lpboolRet = ev.Cancel;
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoStyleDeleteCanceled(object style)
		{
			if (StyleDeleteCanceled != null)
			{
				try
				{
					StyleDeleteCanceled(this, style);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoQueryCancelMasterDelete(object master, ref bool lpboolRet)
		{
			if (QueryCancelMasterDelete != null)
			{
				try
				{
					// Same cancel pattern as QueryCancelQuit, here with the master as the args'
					// object.
					OBDELIXHostBeforeActionEventArgs ev = new OBDELIXHostBeforeActionEventArgs(master, lpboolRet);
					QueryCancelMasterDelete(this, ev);
					lpboolRet = ev.Cancel;
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoMasterDeleteCanceled(object master)
		{
			if (MasterDeleteCanceled != null)
			{
				try
				{
					MasterDeleteCanceled(this, master);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoQueryCancelPageDelete(object page, ref bool lpboolRet)
		{
			if (QueryCancelPageDelete != null)
			{
				try
				{
					// Same cancel pattern as QueryCancelQuit, here with the page as the args'
					// object.
					OBDELIXHostBeforeActionEventArgs ev = new OBDELIXHostBeforeActionEventArgs(page, lpboolRet);
					QueryCancelPageDelete(this, ev);
					lpboolRet = ev.Cancel;
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoPageDeleteCanceled(object page)
		{
			if (PageDeleteCanceled != null)
			{
				try
				{
					PageDeleteCanceled(this, page);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoShapeParentChanged(object shape)
		{
			if (ShapeParentChanged != null)
			{
				try
				{
					ShapeParentChanged(this, shape);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoBeforeShapeTextEdit(object shape)
		{
			if (BeforeShapeTextEdit != null)
			{
				try
				{
					BeforeShapeTextEdit(this, shape);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoShapeExitedTextEdit(object shape)
		{
			if (ShapeExitedTextEdit != null)
			{
				try
				{
					ShapeExitedTextEdit(this, shape);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoQueryCancelSelectionDelete(object selection, ref bool lpboolRet)
		{
			if (QueryCancelSelectionDelete != null)
			{
				try
				{
					// Same cancel pattern as QueryCancelQuit, here with the selection as the args'
					// object.
					OBDELIXHostBeforeActionEventArgs ev = new OBDELIXHostBeforeActionEventArgs(selection, lpboolRet);
					QueryCancelSelectionDelete(this, ev);
					lpboolRet = ev.Cancel;
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		/// <summary>
		/// This only notifies subscribers. The cancel decision itself is made in
		/// DoQueryCancelSelectionDelete.
		/// </summary>
		internal void DoSelectionDeleteCanceled(object selection)
		{
			if (SelectionDeleteCanceled != null)
			{
				try
				{
					SelectionDeleteCanceled(this, selection);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoQueryCancelUngroup(object selection, ref bool lpboolRet)
		{
			if (QueryCancelUngroup != null)
			{
				try
				{
					// Same cancel pattern as QueryCancelQuit, here with the selection being
					// ungrouped as the args' object.
					OBDELIXHostBeforeActionEventArgs ev = new OBDELIXHostBeforeActionEventArgs(selection, lpboolRet);
					QueryCancelUngroup(this, ev);
					lpboolRet = ev.Cancel;
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoUngroupCanceled(object selection)
		{
			if (UngroupCanceled != null)
			{
				try
				{
					UngroupCanceled(this, selection);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoQueryCancelConvertToGroup(object selection, ref bool lpboolRet)
		{
			if (QueryCancelConvertToGroup != null)
			{
				try
				{
					// Same cancel pattern as QueryCancelQuit, here with the selection being
					// grouped as the args' object.
					OBDELIXHostBeforeActionEventArgs ev = new OBDELIXHostBeforeActionEventArgs(selection, lpboolRet);
					QueryCancelConvertToGroup(this, ev);
					lpboolRet = ev.Cancel;
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoConvertToGroupCanceled(object selection)
		{
			if (ConvertToGroupCanceled != null)
			{
				try
				{
					ConvertToGroupCanceled(this, selection);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoQueryCancelSuspend(object app, ref bool lpboolRet)
		{
			if (QueryCancelSuspend != null)
			{
				try
				{
					// Same cancel pattern as QueryCancelQuit. A true result here is what the event
					// description calls denying the suspend request.
					OBDELIXHostBeforeActionEventArgs ev = new OBDELIXHostBeforeActionEventArgs(app, lpboolRet);
					QueryCancelSuspend(this, ev);
					lpboolRet = ev.Cancel;
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoSuspendCanceled(object app)
		{
			if (SuspendCanceled != null)
			{
				try
				{
					SuspendCanceled(this, app);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoBeforeSuspend(object app)
		{
			if (BeforeSuspend != null)
			{
				try
				{
					BeforeSuspend(this, app);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoAfterResume(object app)
		{
			if (AfterResume != null)
			{
				try
				{
					AfterResume(this, app);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoOnKeystrokeMessageForAddon(object msg, ref bool lpboolRet)
		{
			if (OnKeystrokeMessageForAddon != null)
			{
				try
				{
					// This reuses the cancel args for a keystroke message. The msg object is
					// passed through as is, and the returned flag is whatever the last handler
					// left in Cancel.
					OBDELIXHostBeforeActionEventArgs ev = new OBDELIXHostBeforeActionEventArgs(msg, lpboolRet);
					OnKeystrokeMessageForAddon(this, ev);
					lpboolRet = ev.Cancel;
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		#endregion
		#endregion
	}
}
