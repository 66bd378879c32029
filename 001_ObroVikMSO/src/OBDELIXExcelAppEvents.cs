/*
 * Exposes Excel application events as .NET events on a designer component and gives the sink one
 * internal Do method per event to call. Each Do method does nothing when no handler is attached;
 * otherwise it calls the handlers and reports any handler exception to AddinModule.DoError,
 * wrapped by OBDELIXExternalException.Wrap, so the exception does not propagate to the caller. The
 * Before methods wrap the caller's cancel flag in an args object and write the handlers' decision
 * back through the ref parameter. The component keeps no event state between calls.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	/// <summary>
	/// Excel application-level events. The add-in module hands the component to its Excel event sink, which raises these
	/// events; a handler's exception goes to the module's OnError.
	/// </summary>
	[DesignTimeVisible(true), ToolboxItem(false), ComVisible(false)]
	public class OBDELIXExcelAppEvents : OBDELIXBaseAppEvents
	{
		/// <summary>
		/// Created empty in InitializeComponent; nothing in this class adds to it.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Adds itself to the given container before initializing, so the container tracks and
		/// disposes it; a null container fails on the Add call.
		/// </summary>
		public OBDELIXExcelAppEvents(System.ComponentModel.IContainer container)
		{
			container.Add(this);
			InitializeComponent();
		}

		/// <summary>
		/// For creation outside a container; the component is then not added to any container.
		/// </summary>
		public OBDELIXExcelAppEvents()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
		}

		/// <summary>
		/// Hidden from the property grid; a fixed display name for this events component.
		/// </summary>
		[Browsable(false)]
		public override string ClassName
		{
			get { return "Microsoft Excel Events"; }
		}

		/// <summary>
		/// The only event that uses plain EventHandler; DoAfterCalculate takes no arguments and
		/// raises it with EventArgs.Empty.
		/// </summary>
		[Category("Application"), Description("Occurs when all pending refresh activity and all calculation activities have been completed.")]
		public event System.EventHandler AfterCalculate;
		[Category("Application"), Description("Occurs when a new workbook is created.")]
		public event OBDELIXHostActiveObject_EventHandler NewWorkbook;
		[Category("Application"), Description("Occurs when a workbook is opened.")]
		public event OBDELIXHostActiveObject_EventHandler WorkbookOpen;
		[Category("Application"), Description("Occurs when any workbook is activated.")]
		public event OBDELIXHostActiveObject_EventHandler WorkbookActivate;
		[Category("Application"), Description("Occurs when any open workbook is deactivated.")]
		public event OBDELIXHostActiveObject_EventHandler WorkbookDeactivate;
		[Category("Application"), Description("Occurs when a workbook is installed as an add-in.")]
		public event OBDELIXHostActiveObject_EventHandler WorkbookAddinInstall;
		[Category("Application"), Description("Occurs when any add-in workbook is uninstalled.")]
		public event OBDELIXHostActiveObject_EventHandler WorkbookAddinUninstall;
		/// <summary>
		/// The Before events give handlers an args object whose Cancel they may set; the matching
		/// Do methods carry the result back.
		/// </summary>
		[Category("Application"), Description("Occurs immediately before any open workbook closes.")]
		public event OBDELIXHostBeforeAction_EventHandler WorkbookBeforeClose;
		[Category("Application"), Description("Occurs before any open workbook is printed.")]
		public event OBDELIXHostBeforeAction_EventHandler WorkbookBeforePrint;
		[Category("Application"), Description("Occurs before any open workbook is saved.")]
		public event OBDELIXHostBeforeSave_EventHandler WorkbookBeforeSave;
		[Category("Application"), Description("Occurs when a new sheet is created in any open workbook.")]
		public event OBDELIXExcelTarget_EventHandler WorkbookNewSheet;
		[Category("Application"), Description("Occurs after a PivotTable report opens the connection to its data source.")]
		public event OBDELIXExcelTarget_EventHandler WorkbookPivotTableOpenConnection;
		[Category("Application"), Description("Occurs after a PivotTable report closes the connection to its data source.")]
		public event OBDELIXExcelTarget_EventHandler WorkbookPivotTableCloseConnection;
		/// <summary>
		/// The sync step arrives as an OBDELIXSyncEventType and is passed through untouched.
		/// </summary>
		[Category("Application"), Description("Occurs when the local copy of a workbook that is part of a Document Workspace is synchronized with the copy on the server.")]
		public event OBDELIXHostSync_EventHandler WorkbookSync;
		/// <summary>
		/// Import and export share one args type; the export raiser always puts false in its
		/// refresh flag.
		/// </summary>
		[Category("Application"), Description("Occurs before an existing XML data connection is refreshed or new XML data is imported into any open workbook.")]
		public event OBDELIXExcelBeforeXml_EventHandler WorkbookBeforeXmlImport;
		[Category("Application"), Description("Occurs after an existing XML data connection is refreshed or new XML data is imported into any open workbook.")]
		public event OBDELIXExcelAfterXmlImport_EventHandler WorkbookAfterXmlImport;
		[Category("Application"), Description("Occurs before any open workbook exports or saves XML data.")]
		public event OBDELIXExcelBeforeXml_EventHandler WorkbookBeforeXmlExport;
		[Category("Application"), Description("Occurs after any open workbook exports or saves XML data.")]
		public event OBDELIXExcelAfterXmlExport_EventHandler WorkbookAfterXmlExport;
		[Category("Application"), Description("Occurs when the user drills through the recordset or invokes the rowset action on an OLAP PivotTable.")]
		public event OBDELIXExcelRowsetComplete_EventHandler WorkbookRowsetComplete;
		[Category("Application"), Description("Occurs when any sheet is activated.")]
		public event OBDELIXHostActiveObject_EventHandler SheetActivate;
		[Category("Application"), Description("Occurs when any sheet is deactivated.")]
		public event OBDELIXHostActiveObject_EventHandler SheetDeactivate;
		[Category("Application"), Description("Occurs after any worksheet is recalculated or after any changed data is plotted on a chart.")]
		public event OBDELIXHostActiveObject_EventHandler SheetCalculate;
		[Category("Application"), Description("Occurs when cells in any worksheet are changed by the user or by an external link.")]
		public event OBDELIXExcelTarget_EventHandler SheetChange;
		[Category("Application"), Description("Occurs when the selection changes on any worksheet.")]
		public event OBDELIXExcelTarget_EventHandler SheetSelectionChange;
		[Category("Application"), Description("Occurs when you click any hyperlink in Microsoft Excel.")]
		public event OBDELIXExcelTarget_EventHandler SheetFollowHyperlink;
		[Category("Application"), Description("Occurs after the sheet of the PivotTable report has been updated.")]
		public event OBDELIXExcelTarget_EventHandler SheetPivotTableUpdate;
		/// <summary>
		/// Double-click and right-click share one args type that carries the sheet, the range and
		/// the cancel flag.
		/// </summary>
		[Category("Application"), Description("Occurs when any worksheet is double-clicked, before the default double-click action.")]
		public event OBDELIXExcelBeforeAction_EventHandler SheetBeforeDoubleClick;
		[Category("Application"), Description("Occurs when any worksheet is right-clicked, before the default right-click action.")]
		public event OBDELIXExcelBeforeAction_EventHandler SheetBeforeRightClick;
		/// <summary>
		/// Window events give the handler both the workbook and the window.
		/// </summary>
		[Category("Application"), Description("Occurs when any workbook window is activated.")]
		public event OBDELIXHostWindow_EventHandler WindowActivate;
		[Category("Application"), Description("Occurs when any workbook window is deactivated.")]
		public event OBDELIXHostWindow_EventHandler WindowDeactivate;
		[Category("Application"), Description("Occurs when any workbook window is resized.")]
		public event OBDELIXHostWindow_EventHandler WindowResize;

		#region Raising the events

		/// <summary>
		/// Sets the pattern every Do method below follows: no handlers means no work; a throwing
		/// handler stops the rest of a multicast list, and the exception is reported with this
		/// component as the source.
		/// </summary>
		internal void DoAfterCalculate()
		{
			if (AfterCalculate != null)
			{
				try { AfterCalculate(this, EventArgs.Empty); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Hands the new workbook to handlers as an untyped object, without checking it.
		/// </summary>
		internal void DoNewWorkbook(object workbook)
		{
			if (NewWorkbook != null)
			{
				try { NewWorkbook(this, workbook); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Handlers receive the opened workbook untyped, just as the caller passes it.
		/// </summary>
		internal void DoWorkbookOpen(object workbook)
		{
			if (WorkbookOpen != null)
			{
				try { WorkbookOpen(this, workbook); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Same forwarding as DoWorkbookOpen, for activation.
		/// </summary>
		internal void DoWorkbookActivate(object workbook)
		{
			if (WorkbookActivate != null)
			{
				try { WorkbookActivate(this, workbook); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Same forwarding, for deactivation of a workbook.
		/// </summary>
		internal void DoWorkbookDeactivate(object workbook)
		{
			if (WorkbookDeactivate != null)
			{
				try { WorkbookDeactivate(this, workbook); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// The installed add-in workbook is forwarded unchanged.
		/// </summary>
		internal void DoWorkbookAddinInstall(object workbook)
		{
			if (WorkbookAddinInstall != null)
			{
				try { WorkbookAddinInstall(this, workbook); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// The uninstalled add-in workbook is forwarded unchanged.
		/// </summary>
		internal void DoWorkbookAddinUninstall(object workbook)
		{
			if (WorkbookAddinUninstall != null)
			{
				try { WorkbookAddinUninstall(this, workbook); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Seeds the args with the caller's current cancel value, so handlers see an earlier veto.
		/// For example, cancel comes in false, a handler sets Cancel to true, and the caller gets
		/// true back. If a handler throws, the write-back is skipped and cancel keeps its incoming
		/// value.
		/// </summary>
		internal void DoWorkbookBeforeClose(object workbook, ref bool cancel)
		{
			if (WorkbookBeforeClose != null)
			{
				try
				{
					// All handlers share this one args object, so the last handler to set Cancel
					// decides.
					OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(workbook, cancel);
					WorkbookBeforeClose(this, eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Same cancel round trip as DoWorkbookBeforeClose, for printing.
		/// </summary>
		internal void DoWorkbookBeforePrint(object workbook, ref bool cancel)
		{
			if (WorkbookBeforePrint != null)
			{
				try
				{
					OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(workbook, cancel);
					WorkbookBeforePrint(this, eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// saveAsUI only informs handlers; cancel is the only value written back.
		/// </summary>
		internal void DoWorkbookBeforeSave(object workbook, bool saveAsUI, ref bool cancel)
		{
			if (WorkbookBeforeSave != null)
			{
				try
				{
					// The args take the workbook, the save-as flag and the incoming cancel value,
					// in that order.
					OBDELIXHostBeforeSaveEventArgs eventArgs = new OBDELIXHostBeforeSaveEventArgs(workbook, saveAsUI, cancel);
					WorkbookBeforeSave(this, eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Forwards both the workbook and the new sheet.
		/// </summary>
		internal void DoWorkbookNewSheet(object workbook, object sheet)
		{
			if (WorkbookNewSheet != null)
			{
				try { WorkbookNewSheet(this, workbook, sheet); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// The workbook and target go to handlers untouched.
		/// </summary>
		internal void DoWorkbookPivotTableOpenConnection(object workbook, object target)
		{
			if (WorkbookPivotTableOpenConnection != null)
			{
				try { WorkbookPivotTableOpenConnection(this, workbook, target); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Mirrors the open-connection raiser, for the closing connection.
		/// </summary>
		internal void DoWorkbookPivotTableCloseConnection(object workbook, object target)
		{
			if (WorkbookPivotTableCloseConnection != null)
			{
				try { WorkbookPivotTableCloseConnection(this, workbook, target); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Passes the caller's sync type through without checking it.
		/// </summary>
		internal void DoWorkbookSync(object workbook, OBDELIXSyncEventType syncEventType)
		{
			if (WorkbookSync != null)
			{
				try { WorkbookSync(this, workbook, syncEventType); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Copies every import detail into the args; only Cancel comes back, and only when no
		/// handler throws.
		/// </summary>
		internal void DoWorkbookBeforeXmlImport(object workbook, object map, string url, bool isRefresh, ref bool cancel)
		{
			if (WorkbookBeforeXmlImport != null)
			{
				try
				{
					OBDELIXExcelBeforeXmlEventArgs eventArgs = new OBDELIXExcelBeforeXmlEventArgs(workbook, map, url, isRefresh, cancel);
					WorkbookBeforeXmlImport(this, eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// The import result reaches handlers as an ADXxlXmlImportResult, with no translation.
		/// </summary>
		internal void DoWorkbookAfterXmlImport(object workbook, object map, bool isRefresh, ADXxlXmlImportResult result)
		{
			if (WorkbookAfterXmlImport != null)
			{
				try { WorkbookAfterXmlImport(this, workbook, map, isRefresh, result); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Export has no refresh flag, so the args always carry isRefresh false; the cancel round
		/// trip matches the import raiser.
		/// </summary>
		internal void DoWorkbookBeforeXmlExport(object workbook, object map, string url, ref bool cancel)
		{
			if (WorkbookBeforeXmlExport != null)
			{
				try
				{
					OBDELIXExcelBeforeXmlEventArgs eventArgs = new OBDELIXExcelBeforeXmlEventArgs(workbook, map, url, false, cancel);
					WorkbookBeforeXmlExport(this, eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// The export result reaches handlers as an ADXxlXmlExportResult, with no translation.
		/// </summary>
		internal void DoWorkbookAfterXmlExport(object workbook, object map, string url, ADXxlXmlExportResult result)
		{
			if (WorkbookAfterXmlExport != null)
			{
				try { WorkbookAfterXmlExport(this, workbook, map, url, result); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Description, sheet name and success flag are forwarded exactly as the caller gives them.
		/// </summary>
		internal void DoWorkbookRowsetComplete(object workbook, string description, string sheet, bool success)
		{
			if (WorkbookRowsetComplete != null)
			{
				try { WorkbookRowsetComplete(this, workbook, description, sheet, success); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Forwards the activated sheet untyped.
		/// </summary>
		internal void DoSheetActivate(object sheet)
		{
			if (SheetActivate != null)
			{
				try { SheetActivate(this, sheet); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Forwards the deactivated sheet untyped.
		/// </summary>
		internal void DoSheetDeactivate(object sheet)
		{
			if (SheetDeactivate != null)
			{
				try { SheetDeactivate(this, sheet); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Forwards the recalculated sheet untyped.
		/// </summary>
		internal void DoSheetCalculate(object sheet)
		{
			if (SheetCalculate != null)
			{
				try { SheetCalculate(this, sheet); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Handlers get the sheet and the changed range as two separate objects.
		/// </summary>
		internal void DoSheetChange(object sheet, object range)
		{
			if (SheetChange != null)
			{
				try { SheetChange(this, sheet, range); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Same two-object shape as DoSheetChange, for the new selection.
		/// </summary>
		internal void DoSheetSelectionChange(object sheet, object range)
		{
			if (SheetSelectionChange != null)
			{
				try { SheetSelectionChange(this, sheet, range); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Passes the sheet and the clicked hyperlink object.
		/// </summary>
		internal void DoSheetFollowHyperlink(object sheet, object hyperlink)
		{
			if (SheetFollowHyperlink != null)
			{
				try { SheetFollowHyperlink(this, sheet, hyperlink); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Passes the sheet and the updated target.
		/// </summary>
		internal void DoSheetPivotTableUpdate(object sheet, object target)
		{
			if (SheetPivotTableUpdate != null)
			{
				try { SheetPivotTableUpdate(this, sheet, target); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Same cancel round trip as the workbook Before events; here the args also carry the range
		/// that was double-clicked.
		/// </summary>
		internal void DoSheetBeforeDoubleClick(object sheet, object range, ref bool cancel)
		{
			if (SheetBeforeDoubleClick != null)
			{
				try
				{
					OBDELIXExcelBeforeActionEventArgs eventArgs = new OBDELIXExcelBeforeActionEventArgs(sheet, range, cancel);
					SheetBeforeDoubleClick(this, eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Identical to DoSheetBeforeDoubleClick except for the event raised; cancel stays
		/// unchanged if a handler throws.
		/// </summary>
		internal void DoSheetBeforeRightClick(object sheet, object range, ref bool cancel)
		{
			if (SheetBeforeRightClick != null)
			{
				try
				{
					OBDELIXExcelBeforeActionEventArgs eventArgs = new OBDELIXExcelBeforeActionEventArgs(sheet, range, cancel);
					SheetBeforeRightClick(this, eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Forwards the workbook and its activated window.
		/// </summary>
		internal void DoWindowActivate(object workbook, object window)
		{
			if (WindowActivate != null)
			{
				try { WindowActivate(this, workbook, window); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Forwards the workbook and its deactivated window.
		/// </summary>
		internal void DoWindowDeactivate(object workbook, object window)
		{
			if (WindowDeactivate != null)
			{
				try { WindowDeactivate(this, workbook, window); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Forwards the workbook and the resized window; like every raiser here, it does no work
		/// when no handler is attached.
		/// </summary>
		internal void DoWindowResize(object workbook, object window)
		{
			if (WindowResize != null)
			{
				try { WindowResize(this, workbook, window); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		#endregion
	}
}
