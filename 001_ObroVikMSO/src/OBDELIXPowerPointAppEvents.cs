namespace ObroVik.MSO
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Runtime.InteropServices;

#region OBDELIXPowerPointAppEvents

	/// <summary>
	/// Based on the ObroVik.MSO class, this provides IntelliSense event support for PowerPoint specific events.
	/// </summary>
	/// <example>
	/// The following example process PowerPoint SyncEvent event:
	/// <code lang="CS">
	/// void AppEvents_PresentationSync(object presentation, PowerPoint::MsoSyncEventType SyncEventType)
	/// {
	///		System.Windows.Forms.MessageBox.Show(((PowerPoint.Presentation)presentation).Name,SyncEventType);
	/// }
	/// </code>
	/// </example>
	///	<remarks>
	///	For more information regarding how the application object events work please see the following topic:<br /><br />
	///	<img src="AppEventsFlow.png"><br /><br />
	///	</remarks>
	[DesignTimeVisible(true), ToolboxItem(false), ComVisible(false)]
	[ToolboxBitmap(typeof(OBDELIXPowerPointAppEvents), "PowerPoint.bmp")]
	public class OBDELIXPowerPointAppEvents : OBDELIXBaseAppEvents
	{
		/// <summary>
		/// Holds child components created by the designer. It is assigned only in
		/// InitializeComponent.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Public constructor
		/// </summary>
		public OBDELIXPowerPointAppEvents(System.ComponentModel.IContainer container) 
		{
			// Adding the component to the container ties its lifetime to the container, so
			// disposing the container disposes this component. Passing a null container throws
			// before InitializeComponent runs.
			container.Add(this);
			InitializeComponent();
		}
		/// <summary>
		/// Required for designer support - do not use!
		/// </summary>
		public OBDELIXPowerPointAppEvents() 
		{
			// Used by the designer, and not placed in any container, so disposal is left to the
			// caller.
			InitializeComponent();
		}

		/// <summary>
		/// Both constructors call this, so components is never null once construction finishes.
		/// </summary>
		private void InitializeComponent() 
		{ 
			components = new System.ComponentModel.Container(); 
		}

		/// <summary>
		/// Returns the "Microsoft PowerPoint Events" string
		/// </summary>
		[BrowsableAttribute(false)]
		public override string ClassName
		{
			// A fixed name, the same for every instance. Code that looks up the event source by
			// this text depends on the exact string.
			get{return "Microsoft PowerPoint Events";}
		}

		// public
		/// <summary>
		/// Occurs when the selection of text, a shape, or a slide in the active document window changes, whether through the user interface or through code.
		/// </summary>
		[Category("Application"),
		Description("Occurs when the selection of text, a shape, or a slide in the active document window changes, whether through the user interface or through code.")]
		public event OBDELIXHostActiveObject_EventHandler WindowSelectionChange;
		/// <summary>
		/// Occurs when you right-click a shape, a slide, a notes page, or some text. This event is triggered by the MouseUp event.
		/// </summary>
		[Category("Application"),
		Description("Occurs when you right-click a shape, a slide, a notes page, or some text. This event is triggered by the MouseUp event.")]
		public event OBDELIXHostBeforeAction_EventHandler WindowBeforeRightClick;
		/// <summary>
		/// Occurs when you double-click the items in the views listed in the following table.
		/// </summary>
		[Category("Application"),
		Description("Occurs when you double-click the items in the views listed in the following table.")]
		public event OBDELIXHostBeforeAction_EventHandler WindowBeforeDoubleClick;
		/// <summary>
		/// Occurs immediately before any open presentation closes, as it is removed from the Presentations collection.
		/// </summary>
		[Category("Application"),
		Description("Occurs immediately before any open presentation closes, as it is removed from the Presentations collection.")]
		public event OBDELIXHostActiveObject_EventHandler PresentationClose;
		/// <summary>
		/// Occurs before any open presentation is saved.
		/// </summary>
		[Category("Application"),
		Description("Occurs before any open presentation is saved.")]
		public event OBDELIXHostActiveObject_EventHandler PresentationSave;
		/// <summary>
		/// Occurs after an existing presentation is opened, as it is added to the Presentations collection.
		/// </summary>
		[Category("Application"),
		Description("Occurs after an existing presentation is opened, as it is added to the Presentations collection.")]
		public event OBDELIXHostActiveObject_EventHandler PresentationOpen;
		/// <summary>
		/// Occurs after a presentation is created, as it is added to the Presentations collection.
		/// </summary>
		[Category("Application"),
		Description("Occurs after a presentation is created, as it is added to the Presentations collection.")]
		public event OBDELIXHostActiveObject_EventHandler NewPresentation;
		/// <summary>
		/// Occurs when a new slide is created in any open presentation, as the slide is added to the Slides collection.
		/// </summary>
		[Category("Application"),
		Description("Occurs when a new slide is created in any open presentation, as the slide is added to the Slides collection.")]
		public event OBDELIXHostActiveObject_EventHandler PresentationNewSlide;		
		/// <summary>
		/// Occurs when the application window or any document window is activated.
		/// </summary>
		[Category("Application"),
		Description("Occurs when the application window or any document window is activated.")]
		public event OBDELIXHostWindow_EventHandler WindowActivate;
		/// <summary>
		/// Occurs when the application window or any document window is deactivated.
		/// </summary>
		[Category("Application"),
		Description("Occurs when the application window or any document window is deactivated.")]
		public event OBDELIXHostWindow_EventHandler WindowDeactivate;
		/// <summary>
		/// Occurs when you start a slide show. Microsoft PowerPoint creates the slide show window and passes it to this event. If one slide show branches to another, the SlideShowBegin event does not occur again when the second slide show begins.
		/// </summary>
		[Category("Application"),
		Description("Occurs when you start a slide show. Microsoft PowerPoint creates the slide show window and passes it to this event. If one slide show branches to another, the SlideShowBegin event does not occur again when the second slide show begins.")]
		public event OBDELIXHostActiveObject_EventHandler SlideShowBegin;
		/// <summary>
		/// Occurs upon mouse-click or timing animation, but before the animated object becomes visible.
		/// </summary>
		[Category("Application"),
		Description("Occurs upon mouse-click or timing animation, but before the animated object becomes visible.")]
		public event OBDELIXHostActiveObject_EventHandler SlideShowNextBuild;
		/// <summary>
		/// Occurs immediately before the transition to the next slide. For the first slide, occurs immediately after the SlideShowBegin event.
		/// </summary>
		[Category("Application"),
		Description("Occurs immediately before the transition to the next slide. For the first slide, occurs immediately after the SlideShowBegin event.")]
		public event OBDELIXHostActiveObject_EventHandler SlideShowNextSlide;
		/// <summary>
		/// Occurs after a slide show ends— immediately after the last SlideShowNextSlide event occurs.
		/// </summary>
		[Category("Application"),
		Description("Occurs after a slide show ends— immediately after the last SlideShowNextSlide event occurs.")]
		public event OBDELIXHostActiveObject_EventHandler SlideShowEnd;
		/// <summary>
		/// Occurs before a presentation is printed.
		/// </summary>
		[Category("Application"),
		Description("Occurs before a presentation is printed.")]
		public event OBDELIXHostActiveObject_EventHandler PresentationPrint;
		/// <summary>
		/// This event occurs at different times depending on the current view. 
		/// </summary>
		[Category("Application"),
		Description("This event occurs at different times depending on the current view.")]
		public event OBDELIXHostActiveObject_EventHandler SlideSelectionChanged;
		/// <summary>
		/// Occurs after a color scheme is changed.
		/// </summary>
		[Category("Application"),
		Description("Occurs after a color scheme is changed.")]
		public event OBDELIXHostActiveObject_EventHandler ColorSchemeChanged;
		/// <summary>
		/// Occurs before a presentation is saved.
		/// </summary>
		[Category("Application"),
		Description("Occurs before a presentation is saved.")]
		public event OBDELIXHostBeforeAction_EventHandler PresentationBeforeSave;
		/// <summary>
		/// Occurs on the next click on the slide.
		/// </summary>
		[Category("Application"),
		Description("Occurs on the next click on the slide.")]
		public event OBDELIXPowerPointSlideShowNextClick_EventHandler SlideShowNextClick;
		/// <summary>
		/// Occurs after a presentation is created.
		/// </summary>
		[Category("Application"),
		Description("Occurs after a presentation is created.")]
		public event OBDELIXHostActiveObject_EventHandler AfterNewPresentation;
		/// <summary>
		/// Occurs after an existing presentation is opened.
		/// </summary>
		[Category("Application"),
		Description("Occurs after an existing presentation is opened.")]
		public event OBDELIXHostActiveObject_EventHandler AfterPresentationOpen;
		/// <summary>
		/// Occurs when the local copy of a presentation that is part of a Document Workspace is synchronized with the copy on the server.
		/// Provides important status information regarding the success or failure of the synchronization of the presentation.
		/// </summary>
		[Category("Application"),
		Description("Occurs when the local copy of a presentation that is part of a Document Workspace is synchronized with the copy on the server. Provides important status information regarding the success or failure of the synchronization of the presentation.")]
		public event OBDELIXPowerPointPresentationSync_EventHandler PresentationSync;
		/// <summary>
		/// Not documented. 
		/// </summary>
		[Category("Application"),
		Description("Not documented.")]
		public event OBDELIXPowerPointSlideShow_EventHandler SlideShowOnNext;
		/// <summary>
		/// Not documented.
		/// </summary>
		[Category("Application"),
		Description("Not documented.")]
		public event OBDELIXPowerPointSlideShow_EventHandler SlideShowOnPrevious;

		// internal
		internal void DoWindowSelectionChange(object selection)
		{
			// With no subscribers, nothing is raised and nothing is reported.
			if(WindowSelectionChange != null)
			{
				// An exception from one subscriber stops the rest of the invocation list. It is
				// wrapped and passed to the add-in module rather than rethrown, so the host never
				// sees it. The same pattern is repeated in every Do method below.
				try{WindowSelectionChange(this, selection);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		/// <summary>
		/// Returns with cancel changed only when at least one handler ran and every handler
		/// completed.
		/// </summary>
		internal void DoWindowBeforeRightClick(object selection, ref bool cancel)
		{
			// Without subscribers, cancel is left exactly as the host passed it.
			if(WindowBeforeRightClick != null)
			{
				try
				{
					// The caller's cancel flag goes into the args, so every handler sees what the
					// host or an earlier step already decided. The value is copied back only if
					// the handlers return normally. If a handler throws, the next line is skipped
					// and cancel keeps the value it had on entry, so a failing handler can neither
					// cancel the right-click nor undo a cancel.
					OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(selection, cancel);
					WindowBeforeRightClick(this,eventArgs);
					// Only the Cancel value left after the last handler in the invocation list
					// reaches the host. Any handler can overwrite what an earlier one set.
					cancel = eventArgs.Cancel;
				}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		internal void DoWindowBeforeDoubleClick(object selection, ref bool cancel)
		{
			if(WindowBeforeDoubleClick != null)
			{
				try
				{
					// Same cancel rule as the right-click path: the incoming flag is passed in and
					// copied back only when no handler throws.
					OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(selection, cancel);
					WindowBeforeDoubleClick(this,eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		/// <summary>
		/// Subscribers receive the presentation object from the host as it stands, without a typed
		/// wrapper.
		/// </summary>
		internal void DoPresentationClose(object presentation)
		{
			if(PresentationClose != null)
			{
				try{PresentationClose(this, presentation);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		internal void DoPresentationSave(object presentation)
		{
			if(PresentationSave != null)
			{
				try{PresentationSave(this, presentation);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		internal void DoPresentationOpen(object presentation)
		{
			if(PresentationOpen != null)
			{
				try{PresentationOpen(this, presentation);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		internal void DoNewPresentation(object presentation)
		{
			if(NewPresentation != null)
			{
				try{NewPresentation(this, presentation);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		/// <summary>
		/// The argument is the new slide, not the presentation that holds it.
		/// </summary>
		internal void DoPresentationNewSlide(object slide)
		{
			if(PresentationNewSlide != null)
			{
				try{PresentationNewSlide(this, slide);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		/// <summary>
		/// Both the presentation and its document window go to subscribers, in that order, matching
		/// the OBDELIXHostWindow_EventHandler signature.
		/// </summary>
		internal void DoWindowActivate(object presentation, object documentWindow)
		{
			if(WindowActivate != null)
			{
				try{WindowActivate(this, presentation, documentWindow);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		/// <summary>
		/// Same argument order as DoWindowActivate.
		/// </summary>
		internal void DoWindowDeactivate(object presentation, object documentWindow)
		{
			if(WindowDeactivate != null)
			{
				try{WindowDeactivate(this, presentation, documentWindow);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		/// <summary>
		/// The argument is the slide show window created for this show.
		/// </summary>
		internal void DoSlideShowBegin(object slideShowWindow)
		{
			if(SlideShowBegin != null)
			{
				try{SlideShowBegin(this, slideShowWindow);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		internal void DoSlideShowNextBuild(object slideShowWindow)
		{
			if(SlideShowNextBuild != null)
			{
				try{SlideShowNextBuild(this, slideShowWindow);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		internal void DoSlideShowNextSlide(object slideShowWindow)
		{
			if(SlideShowNextSlide != null)
			{
				try{SlideShowNextSlide(this, slideShowWindow);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		/// <summary>
		/// Unlike the other slide show events, this one passes the presentation rather than the
		/// slide show window.
		/// </summary>
		internal void DoSlideShowEnd(object presentation)
		{
			if(SlideShowEnd != null)
			{
				try{SlideShowEnd(this, presentation);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		internal void DoPresentationPrint(object presentation)
		{
			if(PresentationPrint != null)
			{
				try{PresentationPrint(this, presentation);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		/// <summary>
		/// The slide range is passed through uncast, so subscribers decide its type.
		/// </summary>
		internal void DoSlideSelectionChanged(object slideRange)
		{
			if(SlideSelectionChanged != null)
			{
				try{SlideSelectionChanged(this, slideRange);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		/// <summary>
		/// Receives a slide range, the same argument shape as DoSlideSelectionChanged.
		/// </summary>
		internal void DoColorSchemeChanged(object slideRange)
		{
			if(ColorSchemeChanged != null)
			{
				try{ColorSchemeChanged(this, slideRange);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		internal void DoPresentationBeforeSave(object presentation, ref bool cancel)
		{
			if(PresentationBeforeSave != null)
			{
				try
				{
					// Same cancel rule: if a handler throws, the save goes ahead or stays
					// cancelled exactly as the host asked on entry, and the error goes to the
					// add-in module.
					OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(presentation, cancel);
					// When several handlers are subscribed, the last one to set Cancel decides
					// whether the save proceeds.
					PresentationBeforeSave(this,eventArgs);
					cancel = eventArgs.Cancel;
				}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		/// <summary>
		/// The only slide show event that also passes the effect object along with the window.
		/// </summary>
		internal void DoSlideShowNextClick(object slideShowWindow, object effect)
		{
			if(SlideShowNextClick != null)
			{
				try{SlideShowNextClick(this, slideShowWindow, effect);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		internal void DoAfterNewPresentation(object presentation)
		{
			if(AfterNewPresentation != null)
			{
				try{AfterNewPresentation(this, presentation);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		internal void DoAfterPresentationOpen(object presentation)
		{
			if(AfterPresentationOpen != null)
			{
				try{AfterPresentationOpen(this, presentation);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		/// <summary>
		/// The sync type reaches subscribers as an untyped object, so handlers must cast it to the
		/// interop enum themselves.
		/// </summary>
		internal void DoPresentationSync(object presentation, object syncEventType)
		{
			if(PresentationSync != null)
			{
				try{PresentationSync(this, presentation, syncEventType);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		/// <summary>
		/// Subscribers receive the window object exactly as the host passed it.
		/// </summary>
		internal void DoSlideShowOnNext(object window)
		{
			if(SlideShowOnNext != null)
			{
				try{SlideShowOnNext(this, window);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
		internal void DoSlideShowOnPrevious(object window)
		{
			if(SlideShowOnPrevious != null)
			{
				try{SlideShowOnPrevious(this, window);}
				catch(Exception exception){AddinModule.DoError(this, OBDELIXExternalException.Wrap(exception));}
			}
		}
	}
#endregion
}
