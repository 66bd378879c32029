namespace ObroVik.MSO 
{

	#region using
	using System;
	using System.ComponentModel;
	using System.Windows.Forms;
	using System.Drawing;
	using System.Drawing.Design;
	#endregion

	#region OBDELIXPublisherAppEvents
	/// <summary>
	/// Represents the Publisher Events component.
	/// </summary>
	[
	DesignTimeVisible(true), ToolboxBitmap(typeof(OBDELIXPublisherAppEvents), "Publisher.bmp"), 
	System.Runtime.InteropServices.ComVisible(false), 
	ToolboxItem(false)
	]
	public class OBDELIXPublisherAppEvents : OBDELIXBaseAppEvents 
	{
		/// <summary>
		/// We need this to have design-time support and Component Tray icon for Publisher Events 
		/// component in Visual Studio .NET environment.
		/// </summary>
		public OBDELIXPublisherAppEvents(System.ComponentModel.IContainer container)
		{
			//
			// Required for Windows.Forms Class Composition Designer support
			//
			container.Add(this);
			// The component has to be added to the container before initialization so that the
			// designer tracks it and disposes it along with the container. Passing a null
			// container makes this line throw.
			InitializeComponent();
		}

		/// <summary>
		/// We need this to have design-time support and Component Tray icon for Publisher Events 
		/// component in Visual Studio .NET environment.
		/// </summary>
		public OBDELIXPublisherAppEvents()
		{
			//
			// This call is required by the Windows.Forms Designer.
			//
			InitializeComponent();
		}

		/// <summary>
		/// Holds child components for designer support. It is created in InitializeComponent and
		/// nothing is added to it here.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Kept minimal so that both constructors leave the component in the same initial state.
		/// </summary>
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
		}

		/// <summary>
		/// Indicates the class name of the current Publisher Events component.
		/// </summary>
		[Browsable(false)]
		public override string ClassName
		{
			get
			{
				// This fixed string identifies the component kind. Changing it changes what the
				// base class and any code comparing ClassName will see.
				return "Microsoft Publisher Events";
			}
		}

		#region Events
		/// <summary>
		/// Relay methods are internal so that only the add-in's event sink can raise these events.
		/// Each one passes this component as the sender and the host object as the argument.
		/// </summary>
		internal void DoWindowActivate(object window)
		{
			// With no subscribers nothing is raised, and for the ref variants the host's value is
			// returned untouched.
			if(this.WindowActivate != null)
			{
				try
				{
					this.WindowActivate(this, window);
				}
				catch(System.Exception ex)
				{
					// Exceptions from add-in handlers are wrapped and routed to the add-in
					// module's error reporting instead of being rethrown. This keeps them from
					// unwinding back into the host's event call. The same pattern is used in every
					// relay method below.
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoWindowDeactivate(object window)
		{
			if(this.WindowDeactivate != null)
			{
				try
				{
					this.WindowDeactivate(this, window);
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoWindowPageChange(object view)
		{
			if(this.WindowPageChange != null)
			{
				try
				{
					this.WindowPageChange(this, view);
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		/// <summary>
		/// Raised when the host reports that it is quitting. Handlers should avoid long work here
		/// because the host is waiting on this call.
		/// </summary>
		internal void DoQuit()
		{
			if(this.Quit != null)
			{
				try
				{
					// Quit and the catalog events carry no host object, so the shared empty args
					// instance is passed.
					this.Quit(this, System.EventArgs.Empty);
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoNewDocument(object document)
		{
			if(this.NewDocument != null)
			{
				try
				{
					this.NewDocument(this, document);
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoDocumentOpen(object document)
		{
			if(this.DocumentOpen != null)
			{
				try
				{
					this.DocumentOpen(this, document);
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoDocumentBeforeClose(object document, ref bool cancel)
		{
			if(this.DocumentBeforeClose != null)
			{
				try
				{
					// The args carry the host's current cancel value in, so a handler can see an
					// earlier decision and keep or override it.
					OBDELIXHostBeforeActionEventArgs ea = 
						new OBDELIXHostBeforeActionEventArgs(document, cancel);
					this.DocumentBeforeClose(this, ea);
					// Copy the handler's decision back to the host's ref flag only after every
					// subscriber has run. If a handler throws, this line is skipped and cancel
					// keeps the host's original value, so an error never cancels the close by
					// itself.
					cancel = ea.Cancel;
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoMailMergeAfterMerge(object document)
		{
			if(this.MailMergeAfterMerge != null)
			{
				try
				{
					this.MailMergeAfterMerge(this, document);
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoMailMergeAfterRecordMerge(object document)
		{
			if(this.MailMergeAfterRecordMerge != null)
			{
				try
				{
					this.MailMergeAfterRecordMerge(this, document);
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoMailMergeBeforeMerge(object document, 
			long startRecord, long endRecord, ref bool cancel)
		{
			if(this.MailMergeBeforeMerge != null)
			{
				try
				{
					OBDELIXPublisherBeforeMergeEventArgs e = 
						new OBDELIXPublisherBeforeMergeEventArgs(
						document, startRecord, endRecord, cancel);
					this.MailMergeBeforeMerge(this, e);
					// The record range is only passed to handlers, and only the Cancel flag flows
					// back. A handler exception leaves cancel as the host supplied it, so the
					// merge proceeds unless a handler finished and asked to stop.
					cancel = e.Cancel;
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}

		internal void DoMailMergeBeforeRecordMerge(object document, ref bool cancel)
		{
			if(this.MailMergeBeforeRecordMerge != null)
			{
				try
				{
				    OBDELIXHostBeforeActionEventArgs e = 
						new OBDELIXHostBeforeActionEventArgs(document, cancel);
					this.MailMergeBeforeRecordMerge(this, e);
					// Same write-back rule as the whole-merge case, applied to each record. A
					// throwing handler leaves cancel unchanged for that record.
					cancel = e.Cancel;
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoMailMergeDataSourceLoad(object document)
		{
			if(this.MailMergeDataSourceLoad != null)
			{
				try
				{
					this.MailMergeDataSourceLoad(this, document);
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoMailMergeWizardSendToCustom(object document)
		{
			if(this.MailMergeWizardSendToCustom != null)
			{
				try
				{
					this.MailMergeWizardSendToCustom(this, document);
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoMailMergeWizardStateChange(object document, int fromState)
		{
			if(this.MailMergeWizardStateChange != null)
			{
				try
				{
					// fromState is forwarded exactly as the host gave it, without range checks.
					this.MailMergeWizardStateChange(this, document, fromState);
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoMailMergeDataSourceValidate(object document, ref bool handled)
		{
			if(this.MailMergeDataSourceValidate != null)
			{
				try
				{
					OBDELIXHostBeforeActionEventArgs e = 
						new OBDELIXHostBeforeActionEventArgs(document, handled);
					this.MailMergeDataSourceValidate(this, e);
					// The handler's Cancel value is written back into handled, so a handler that
					// sets Cancel to true reports the validation as handled to the host. If the
					// handler throws, this line is skipped and handled keeps the value the host
					// passed in.
					handled = e.Cancel;
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoMailMergeInsertBarcode(object document, ref bool okToInsert)
		{
			if(this.MailMergeInsertBarcode != null)
			{
				try
				{
					OBDELIXHostBeforeActionEventArgs e = 
						new OBDELIXHostBeforeActionEventArgs(document, okToInsert);
					this.MailMergeInsertBarcode(this, e);
					// The handler's Cancel value is copied into okToInsert, so setting Cancel to
					// true in a handler makes okToInsert true for the host. If the handler throws,
					// okToInsert stays as the host passed it.
					okToInsert = e.Cancel;
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoMailMergeRecipientListClose(object document)
		{
			if(this.MailMergeRecipientListClose != null)
			{
				try
				{
					this.MailMergeRecipientListClose(this, document);
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoMailMergeGenerateBarcode(object document, ref string bstrString)
		{
			if(this.MailMergeGenerateBarcode != null)
			{
				try
				{
					// The args are seeded with the host's string so handlers can read the current
					// barcode data before replacing it.
					OBDELIXPublisherGenerateBarcodeEventArgs e = 
						new OBDELIXPublisherGenerateBarcodeEventArgs(document, bstrString);
					this.MailMergeGenerateBarcode(this, e);
					// Whatever the handler leaves in BarCode goes back to the host through
					// bstrString. The args start with the host's string, so a handler that never
					// touches BarCode returns it unchanged. If the handler throws, bstrString is
					// left as it came in.
					bstrString = e.BarCode;
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoMailMergeWizardFollowUpCustom(object document)
		{
			if(this.MailMergeWizardFollowUpCustom != null)
			{
				try
				{
					this.MailMergeWizardFollowUpCustom(this, document);
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoBeforePrint(object document, ref bool cancel)
		{
			if(this.BeforePrint != null)
			{
				try
				{
					OBDELIXHostBeforeActionEventArgs e = 
						new OBDELIXHostBeforeActionEventArgs(document, cancel);
					this.BeforePrint(this, e);
					// Printing waits for this call, so the returned flag decides whether it goes
					// ahead. On a handler exception, cancel keeps the host's value.
					cancel = e.Cancel;
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoAfterPrint(object document)
		{
			if(this.AfterPrint != null)
			{
				try
				{
					this.AfterPrint(this, document);
				}
				catch(System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		
		/// <summary>
		/// Raised when the host shows its catalog of publication wizards. It is paired with
		/// DoHideCatalogUI.
		/// </summary>
		internal void DoShowCatalogUI()
		{
			if(this.ShowCatalogUI != null)
			{
				try
				{
					this.ShowCatalogUI(this, System.EventArgs.Empty);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		internal void DoHideCatalogUI()
		{
			if(this.HideCatalogUI != null)
			{
				try
				{
					this.HideCatalogUI(this, System.EventArgs.Empty);
				}
				catch (System.Exception ex)
				{
					AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
			}
		}
		#endregion

		#region Event handlers
		/// <summary>
		/// Occurs when the application window is activated.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs when the application window is activated.")
		]
		public event OBDELIXHostActiveObject_EventHandler WindowActivate;

		/// <summary>
		/// Occurs when the application window is deactivated.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs when the application window is deactivated.")
		]
		public event OBDELIXHostActiveObject_EventHandler WindowDeactivate;

		/// <summary>
		/// Occurs when switching the view from one page to another page in a publication.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs when switching the view from one page to another page in a publication.")
		]
		public event OBDELIXHostActiveObject_EventHandler WindowPageChange;

		/// <summary>
		/// Occurs when the user quits Microsoft Publisher.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs when the user quits Microsoft Publisher.")
		]
		public event OBDELIXHostActiveObject_EventHandler Quit;

		/// <summary>
		/// Occurs when a new publication is created.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs when a new publication is created.")
		]
		public event OBDELIXHostActiveObject_EventHandler NewDocument;

		/// <summary>
		/// Occurs when opening a document.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs when opening a document.")
		]
		public event OBDELIXHostActiveObject_EventHandler DocumentOpen;

		/// <summary>
		/// Occurs immediately before any open document closes.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs immediately before any open document closes.")
		]
		public event OBDELIXHostBeforeAction_EventHandler DocumentBeforeClose;

		/// <summary>
		/// Occurs after all records in a mail merge have merged successfully.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs after all records in a mail merge have merged successfully.")
		]
		public event OBDELIXHostActiveObject_EventHandler MailMergeAfterMerge;

		/// <summary>
		/// Occurs after each record in the data source successfully merges in a mail merge.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs after each record in the data source successfully merges in a mail merge.")
		]
		public event OBDELIXHostActiveObject_EventHandler MailMergeAfterRecordMerge;

		/// <summary>
		/// Occurs when a merge is executed before any records in a mail merge have merged.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs when a merge is executed before any records in a mail merge have merged.")
		]
		public event OBDELIXPublisherBeforeMerge_EventHandler MailMergeBeforeMerge;

		/// <summary>
		/// Occurs as a merge is executed for the individual records in a merge.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs as a merge is executed for the individual records in a merge.")
		]
		public event OBDELIXHostBeforeAction_EventHandler MailMergeBeforeRecordMerge;

		/// <summary>
		/// Occurs when the data source is loaded for a mail merge.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs when the data source is loaded for a mail merge.")
		]
		public event OBDELIXHostActiveObject_EventHandler MailMergeDataSourceLoad;

		/// <summary>
		/// Occurs when the custom button is clicked on step six of the Mail Merge Wizard.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs when the custom button is clicked on step six of the Mail Merge Wizard.")
		]
		public event OBDELIXHostActiveObject_EventHandler MailMergeWizardSendToCustom;

		/// <summary>
		/// Occurs when a user changes from a specified step to a specified step in the Mail Merge Wizard.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs when a user changes from a specified step to a specified step in the Mail Merge Wizard.")
		]
		public event OBDELIXPublisherWizardStateChange_EventHandler MailMergeWizardStateChange;

		/// <summary>
		/// Occurs when a user performs address verification by clicking Validate in the Mail Merge Recipients dialog box.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs when a user performs address verification by clicking Validate in the Mail Merge Recipients dialog box.")
		]
		public event OBDELIXHostBeforeAction_EventHandler MailMergeDataSourceValidate;

		/// <summary>
		/// Occurs when the user issues the command to insert postal barcodes into a mail-merge 
		/// publication, either in the Microsoft Office Publisher user interface (UI), or programmatically.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs when the user issues the command to insert postal barcodes into a mail-merge publication, either in the Microsoft Office Publisher user interface (UI), or programmatically.")
		]
		public event OBDELIXHostBeforeAction_EventHandler MailMergeInsertBarcode;

		/// <summary>
		/// Fires when the user closes the Mail Merge Recipients dialog box. (From the Mail Merge 
		/// or E-mail Merge task pane, click Edit Recipient List). Also fires when the user closes 
		/// the Catalog Merge Product List dialog box, which opens when the user clicks Edit Product 
		/// List in the Catalog Merge task pane.
		/// </summary>
		[
		Category("Application"), 
		Description(@"Fires when the user closes the Mail Merge Recipients dialog box. (From the Mail Merge or E-mail Merge task pane, click Edit Recipient List). Also fires when the user closes the Catalog Merge Product List dialog box, which opens when the user clicks Edit Product List in the Catalog Merge task pane.")
		]
		public event OBDELIXHostActiveObject_EventHandler MailMergeRecipientListClose;

		/// <summary>
		/// Occurs when Microsoft Office Publisher requires data to generate barcodes in a mail-merge 
		/// publication, in particular when the mail-merge recipient list changes.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs when Microsoft Office Publisher requires data to generate barcodes in a mail-merge publication, in particular when the mail-merge recipient list changes.")
		]
		public event OBDELIXPublisherGenerateBarcode_EventHandler MailMergeGenerateBarcode;

		/// <summary>
		/// Fires when the string that appears as the fourth item under Prepare to follow-up on this 
		/// mailing on the third Mail Merge task pane in the Microsoft Office Publisher user interface is clicked.
		/// </summary>
		[
		Category("Application"), 
		Description("Fires when the string that appears as the fourth item under Prepare to follow-up on this mailing on the third Mail Merge task pane in the Microsoft Office Publisher user interface is clicked.")
		]
		public event OBDELIXHostActiveObject_EventHandler MailMergeWizardFollowUpCustom;

		/// <summary>
		/// Occurs before the publication is printed or previewed. This event fires only after the 
		/// document fully loads and the onload events are returned. Printing does not occur until 
		/// the event handler executes.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs before the publication is printed or previewed. This event fires only after the document fully loads and the onload events are returned. Printing does not occur until the event handler executes.")
		]
		public event OBDELIXHostBeforeAction_EventHandler BeforePrint;

		/// <summary>
		/// This event is fired after all variables and fields are printed. User interface 
		/// control does not return to the user until the event handler is executed. The event is 
		/// called after all the drawing operations are complete (in other words, after the 
		/// software's job is complete and the printing hardware takes over).
		/// </summary>
		[
		Category("Application"), 
		Description(@"This event is fired after all variables and fields are printed. User interface control does not return to the user until the event handler is executed. The event is called after all the drawing operations are complete (in other words, after the software's job is complete and the printing hardware takes over).")
		]
		public event OBDELIXHostActiveObject_EventHandler AfterPrint;

		/// <summary>
		/// Fires when the catalog of publication wizards is displayed in the Microsoft Office 
		/// Publisher user interface.
		/// </summary>
		[
		Category("Application"), 
		Description("Fires when the catalog of publication wizards is displayed in the Microsoft Office Publisher user interface.")
		]
		public event System.EventHandler ShowCatalogUI;

		/// <summary>
		/// Occurs when the catalog of publication wizards is hidden in the Microsoft Office 
		/// Publisher user interface.
		/// </summary>
		[
		Category("Application"), 
		Description("Occurs when the catalog of publication wizards is hidden in the Microsoft Office Publisher user interface.")
		]
		public event System.EventHandler HideCatalogUI;
		#endregion
	}
	#endregion
}
