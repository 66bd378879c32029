/*
 * Exposes Word application events as component events: the Word event sink calls the internal Do
 * methods, and each method raises one event only when a handler is attached. Every Do method wraps
 * the handler call in a try block, so a handler's exception never travels back to Word. Instead it
 * is wrapped by OBDELIXExternalException.Wrap and passed to AddinModule.DoError. Events that let
 * handlers change Word's behaviour build an event-args object from the incoming ref values, raise
 * the event, then copy the args' properties back into the ref parameters, which is how Word
 * receives the handler's answer.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	/// <summary>
	/// Word application-level events. The add-in module hands the component to its Word event sink, which raises these
	/// events; a handler's exception goes to the module's OnError.
	/// </summary>
	[DesignTimeVisible(true), ToolboxItem(false), ComVisible(false)]
	public class OBDELIXWordAppEvents : OBDELIXBaseAppEvents
	{
		/// <summary>
		/// Created by InitializeComponent on every construction; no code in this class adds
		/// anything to it.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Designer constructor: adding the component to the container gives it a site and ties its
		/// disposal to the container's; a null container throws at container.Add before
		/// InitializeComponent runs.
		/// </summary>
		public OBDELIXWordAppEvents(System.ComponentModel.IContainer container)
		{
			container.Add(this);
			InitializeComponent();
		}

		/// <summary>
		/// Constructor for code use, where no container owns the component.
		/// </summary>
		public OBDELIXWordAppEvents()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
		}

		/// <summary>
		/// Fixed display name for this event set, overriding the base member and hidden from the
		/// property grid.
		/// </summary>
		[Browsable(false)]
		public override string ClassName
		{
			get { return "Microsoft Word Events"; }
		}

		[Category("Application"), Description("Occurs when the add-in connects to Word.")]
		public event System.EventHandler Startup;
		[Category("Application"), Description("Occurs when Word quits.")]
		public event System.EventHandler Quit;
		[Category("Application"), Description("Occurs when a new document is created, when an existing document is opened, or when another document is made the active document.")]
		public event System.EventHandler DocumentChange;
		/// <summary>
		/// Handlers receive the opened document object directly as the second argument, with no
		/// event-args wrapper.
		/// </summary>
		[Category("Application"), Description("Occurs when a document is opened.")]
		public event OBDELIXHostActiveObject_EventHandler DocumentOpen;
		[Category("Application"), Description("Occurs when a new document is created.")]
		public event OBDELIXHostActiveObject_EventHandler NewDocument;
		/// <summary>
		/// Handlers get before-action args holding the document and the current cancel flag; the
		/// Cancel value they leave is handed back to Word.
		/// </summary>
		[Category("Application"), Description("Occurs immediately before any open document closes.")]
		public event OBDELIXHostBeforeAction_EventHandler DocumentBeforeClose;
		[Category("Application"), Description("Occurs before any open document is printed.")]
		public event OBDELIXHostBeforeAction_EventHandler DocumentBeforePrint;
		/// <summary>
		/// Both SaveAsUI and Cancel come back to Word, so a handler can change either one
		/// independently.
		/// </summary>
		[Category("Application"), Description("Occurs before any open document is saved.")]
		public event OBDELIXHostBeforeSave_EventHandler DocumentBeforeSave;
		[Category("Application"), Description("Occurs when the local copy of a document that is part of a Document Workspace is synchronized with the copy on the server.")]
		public event OBDELIXHostSync_EventHandler DocumentSync;
		[Category("Application"), Description("Occurs when any document window is activated.")]
		public event OBDELIXHostWindow_EventHandler WindowActivate;
		[Category("Application"), Description("Occurs when any document window is deactivated.")]
		public event OBDELIXHostWindow_EventHandler WindowDeactivate;
		[Category("Application"), Description("Occurs when the application window is resized or moved.")]
		public event OBDELIXHostWindow_EventHandler WindowSize;
		[Category("Application"), Description("Occurs when the selection changes in the active document window.")]
		public event OBDELIXHostActiveObject_EventHandler WindowSelectionChange;
		[Category("Application"), Description("Occurs when the editing area of a document window is right-clicked, before the default right-click action.")]
		public event OBDELIXHostBeforeAction_EventHandler WindowBeforeRightClick;
		[Category("Application"), Description("Occurs when the editing area of a document window is double-clicked, before the default double-click action.")]
		public event OBDELIXHostBeforeAction_EventHandler WindowBeforeDoubleClick;
		[Category("Application"), Description("Occurs when a user clicks the E-postage Properties (Labels and Envelopes dialog box) button or Print Electronic Postage button.")]
		public event OBDELIXHostActiveObject_EventHandler EPostagePropertyDialog;
		[Category("Application"), Description("Occurs when a user inserts electronic postage into a document.")]
		public event OBDELIXHostActiveObject_EventHandler EPostageInsert;
		[Category("Application"), Description("Occurs when a user inserts electronic postage into a document, with the addresses and envelope.")]
		public event OBDELIXWordEPostageInsertEx_EventHandler EPostageInsertEx;
		/// <summary>
		/// Reuses the two-object window handler shape: the first object is the merge's main
		/// document, the second the document the merge produced.
		/// </summary>
		[Category("Application"), Description("Occurs after all records in a mail merge have merged successfully; the second object is the document the merge produced.")]
		public event OBDELIXHostWindow_EventHandler MailMergeAfterMerge;
		[Category("Application"), Description("Occurs after each record in the data source successfully merges in a mail merge.")]
		public event OBDELIXHostActiveObject_EventHandler MailMergeAfterRecordMerge;
		/// <summary>
		/// Uses the before-merge args type that carries the start and end record numbers together
		/// with the cancel flag.
		/// </summary>
		[Category("Application"), Description("Occurs when a merge is executed before any records merge.")]
		public event OBDELIXPublisherBeforeMerge_EventHandler MailMergeBeforeMerge;
		[Category("Application"), Description("Occurs as a merge is executed for the individual records in a merge.")]
		public event OBDELIXHostBeforeAction_EventHandler MailMergeBeforeRecordMerge;
		[Category("Application"), Description("Occurs when the data source is loaded for a mail merge.")]
		public event OBDELIXHostActiveObject_EventHandler MailMergeDataSourceLoad;
		/// <summary>
		/// Raised through before-action args, but the args' Cancel property is returned to Word as
		/// the handled flag rather than as a cancel.
		/// </summary>
		[Category("Application"), Description("Occurs when a user validates mail merge recipients by clicking Validate in the Mail Merge Recipients dialog box; e.Cancel tells Word the add-in handled it.")]
		public event OBDELIXHostBeforeAction_EventHandler MailMergeDataSourceValidate;
		[Category("Application"), Description("Occurs when a user validates mail merge recipients; e.Cancel tells Word the add-in handled it.")]
		public event OBDELIXHostBeforeAction_EventHandler MailMergeDataSourceValidate2;
		[Category("Application"), Description("Occurs when the custom button is clicked on step six of the Mail Merge Wizard.")]
		public event OBDELIXHostActiveObject_EventHandler MailMergeWizardSendToCustom;
		/// <summary>
		/// Handlers may rewrite the from step, the to step and the handled flag, and all three are
		/// returned to Word.
		/// </summary>
		[Category("Application"), Description("Occurs when a user changes from a specified step to a specified step in the Mail Merge Wizard.")]
		public event OBDELIXWordWizardStateChange_EventHandler MailMergeWizardStateChange;
		[Category("Application"), Description("Occurs when the parent XML node of the current selection changes.")]
		public event OBDELIXWordXMLSelectionChange_EventHandler XMLSelectionChange;
		[Category("Application"), Description("Occurs when there is a validation error in the document.")]
		public event OBDELIXHostActiveObject_EventHandler XMLValidationError;

		#region Raising the events

		/// <summary>
		/// Takes no arguments from Word, so handlers receive EventArgs.Empty; a throwing handler is
		/// reported and the method returns normally.
		/// </summary>
		internal void DoStartup()
		{
			if (Startup != null)
			{
				try { Startup(this, EventArgs.Empty); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Same guard-and-report pattern as DoStartup; Word never sees an exception from a Quit
		/// handler.
		/// </summary>
		internal void DoQuit()
		{
			if (Quit != null)
			{
				try { Quit(this, EventArgs.Empty); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoDocumentChange()
		{
			if (DocumentChange != null)
			{
				try { DocumentChange(this, EventArgs.Empty); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Passes the document object through unchanged; nothing is returned to Word.
		/// </summary>
		internal void DoDocumentOpen(object document)
		{
			if (DocumentOpen != null)
			{
				try { DocumentOpen(this, document); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoNewDocument(object document)
		{
			if (NewDocument != null)
			{
				try { NewDocument(this, document); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// The incoming cancel seeds the args, so handlers see the value Word passed. All attached
		/// handlers share this one args object, so the last value written to Cancel wins. If a
		/// handler throws, the remaining handlers in the invocation list are not called, and the
		/// copy-back line is skipped. Example: Word passes false, the first handler sets Cancel
		/// true, the second throws, and cancel stays false.
		/// </summary>
		internal void DoDocumentBeforeClose(object document, ref bool cancel)
		{
			if (DocumentBeforeClose != null)
			{
				try
				{
					OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(document, cancel);
					DocumentBeforeClose(this, eventArgs);
					// Without this copy the handler's choice would be lost, because the bool went
					// into the args by value.
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Same seed, raise and copy-back sequence as DoDocumentBeforeClose, applied to printing.
		/// </summary>
		internal void DoDocumentBeforePrint(object document, ref bool cancel)
		{
			if (DocumentBeforePrint != null)
			{
				try
				{
					OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(document, cancel);
					DocumentBeforePrint(this, eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Both ref flags go into one args object and both come back. A handler can therefore clear
		/// SaveAsUI to suppress the dialog and still leave Cancel false so the save goes ahead.
		/// </summary>
		internal void DoDocumentBeforeSave(object document, ref bool saveAsUI, ref bool cancel)
		{
			if (DocumentBeforeSave != null)
			{
				try
				{
					OBDELIXHostBeforeSaveEventArgs eventArgs = new OBDELIXHostBeforeSaveEventArgs(document, saveAsUI, cancel);
					DocumentBeforeSave(this, eventArgs);
					saveAsUI = eventArgs.SaveAsUI;
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// The sync type is forwarded as the handler's third argument; nothing is returned to Word.
		/// </summary>
		internal void DoDocumentSync(object document, OBDELIXSyncEventType syncEventType)
		{
			if (DocumentSync != null)
			{
				try { DocumentSync(this, document, syncEventType); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Document and window are forwarded as they arrive; the deactivate and size methods below
		/// follow the same shape.
		/// </summary>
		internal void DoWindowActivate(object document, object window)
		{
			if (WindowActivate != null)
			{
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

		/// <summary>
		/// The selection object is the only data passed to the handlers.
		/// </summary>
		internal void DoWindowSelectionChange(object selection)
		{
			if (WindowSelectionChange != null)
			{
				try { WindowSelectionChange(this, selection); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Here the args are built around the selection rather than a document; only Cancel is
		/// copied back.
		/// </summary>
		internal void DoWindowBeforeRightClick(object selection, ref bool cancel)
		{
			if (WindowBeforeRightClick != null)
			{
				try
				{
					OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(selection, cancel);
					WindowBeforeRightClick(this, eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Same selection-based args and copy-back as DoWindowBeforeRightClick, applied to
		/// double-clicks.
		/// </summary>
		internal void DoWindowBeforeDoubleClick(object selection, ref bool cancel)
		{
			if (WindowBeforeDoubleClick != null)
			{
				try
				{
					OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(selection, cancel);
					WindowBeforeDoubleClick(this, eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoEPostagePropertyDialog(object document)
		{
			if (EPostagePropertyDialog != null)
			{
				try { EPostagePropertyDialog(this, document); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoEPostageInsert(object document)
		{
			if (EPostageInsert != null)
			{
				try { EPostageInsert(this, document); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Only fCancel is a ref parameter. The ten other values are stored in getter-only
		/// properties on the args, so handlers can read the address ranges, envelope size, printer
		/// and feed but can change only Cancel.
		/// </summary>
		internal void DoEPostageInsertEx(object document, int cpDeliveryAddrStart, int cpDeliveryAddrEnd, int cpReturnAddrStart, int cpReturnAddrEnd, int xaWidth, int yaHeight, string bstrPrinterName, string bstrPaperFeed, bool fPrint, ref bool fCancel)
		{
			if (EPostageInsertEx != null)
			{
				try
				{
					OBDELIXWordEPostageInsertExEventArgs eventArgs = new OBDELIXWordEPostageInsertExEventArgs(document, cpDeliveryAddrStart, cpDeliveryAddrEnd, cpReturnAddrStart, cpReturnAddrEnd, xaWidth, yaHeight, bstrPrinterName, bstrPaperFeed, fPrint, fCancel);
					EPostageInsertEx(this, eventArgs);
					fCancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Forwards the source document and the merged result document as two separate arguments.
		/// </summary>
		internal void DoMailMergeAfterMerge(object document, object documentResult)
		{
			if (MailMergeAfterMerge != null)
			{
				try { MailMergeAfterMerge(this, document, documentResult); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoMailMergeAfterRecordMerge(object document)
		{
			if (MailMergeAfterRecordMerge != null)
			{
				try { MailMergeAfterRecordMerge(this, document); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Only cancel is copied back; startRecord and endRecord go into the args but are not
		/// returned to Word.
		/// </summary>
		internal void DoMailMergeBeforeMerge(object document, long startRecord, long endRecord, ref bool cancel)
		{
			if (MailMergeBeforeMerge != null)
			{
				try
				{
					OBDELIXPublisherBeforeMergeEventArgs eventArgs = new OBDELIXPublisherBeforeMergeEventArgs(document, startRecord, endRecord, cancel);
					MailMergeBeforeMerge(this, eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// The same before-action sequence applies to each record: Cancel is seeded from the
		/// incoming flag and copied back afterwards.
		/// </summary>
		internal void DoMailMergeBeforeRecordMerge(object document, ref bool cancel)
		{
			if (MailMergeBeforeRecordMerge != null)
			{
				try
				{
					OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(document, cancel);
					MailMergeBeforeRecordMerge(this, eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoMailMergeDataSourceLoad(object document)
		{
			if (MailMergeDataSourceLoad != null)
			{
				try { MailMergeDataSourceLoad(this, document); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// The handled flag travels through Cancel. An incoming handled value of true appears to
		/// handlers as Cancel true, and a handler that sets Cancel true reports to Word that the
		/// add-in performed the validation.
		/// </summary>
		internal void DoMailMergeDataSourceValidate(object document, ref bool handled)
		{
			if (MailMergeDataSourceValidate != null)
			{
				try
				{
					OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(document, handled);
					MailMergeDataSourceValidate(this, eventArgs);
					handled = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Same Cancel-as-handled mapping as DoMailMergeDataSourceValidate, applied to the second
		/// validate event.
		/// </summary>
		internal void DoMailMergeDataSourceValidate2(object document, ref bool handled)
		{
			if (MailMergeDataSourceValidate2 != null)
			{
				try
				{
					OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(document, handled);
					MailMergeDataSourceValidate2(this, eventArgs);
					handled = eventArgs.Cancel;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		internal void DoMailMergeWizardSendToCustom(object document)
		{
			if (MailMergeWizardSendToCustom != null)
			{
				try { MailMergeWizardSendToCustom(this, document); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// All three ref values go in and come back. Example: Word moves from step 2 to step 3, and
		/// a handler sets ToState to 5 and Handled to true. On return toState is 5 and handled is
		/// true.
		/// </summary>
		internal void DoMailMergeWizardStateChange(object document, ref int fromState, ref int toState, ref bool handled)
		{
			if (MailMergeWizardStateChange != null)
			{
				try
				{
					OBDELIXWordWizardStateChangeEventArgs eventArgs = new OBDELIXWordWizardStateChangeEventArgs(document, fromState, toState, handled);
					MailMergeWizardStateChange(this, eventArgs);
					fromState = eventArgs.FromState;
					toState = eventArgs.ToState;
					handled = eventArgs.Handled;
				}
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// The selection, the old and new XML nodes and the current reason value are forwarded to
		/// the handlers in one call.
		/// </summary>
		internal void DoXMLSelectionChange(object selection, object oldXMLNode, object newXMLNode, ref long reason)
		{
			if (XMLSelectionChange != null)
			{
				try { XMLSelectionChange(this, selection, oldXMLNode, newXMLNode, reason); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		/// <summary>
		/// Forwards the XML node that failed validation as the handler's only data.
		/// </summary>
		internal void DoXMLValidationError(object xmlNode)
		{
			if (XMLValidationError != null)
			{
				try { XMLValidationError(this, xmlNode); }
				catch (Exception exception) { AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception)); }
			}
		}

		#endregion
	}
}
