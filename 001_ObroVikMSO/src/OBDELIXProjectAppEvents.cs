using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
  /// <summary>
  ///   Represents the event sink object for the Microsoft Office Project 2003 Application interface.
  /// </summary>
  [ToolboxBitmap(typeof(OBDELIXProjectAppEvents), "Project.bmp")]
  [ToolboxItem(false)]
  [ComVisible(false)]
  [DesignTimeVisible(true)]
  public class OBDELIXProjectAppEvents : OBDELIXBaseAppEvents
  {
    /// <summary>
    /// Adding the component to the designer container ties its lifetime to that container. It must
    /// happen before InitializeComponent, which only creates the inner container.
    /// </summary>
    public OBDELIXProjectAppEvents(System.ComponentModel.IContainer container)
    {
      ///<summary>
      /// Required for Windows.Forms Class Composition Designer support
      ///</summary>
      container.Add(this);
      InitializeComponent();
    }
    /// <summary>
    /// This parameterless form is used when no designer container is involved, so nothing else owns
    /// this component.
    /// </summary>
    public OBDELIXProjectAppEvents()
    {
      InitializeComponent();
    }
    private System.ComponentModel.Container components = null;

    private void InitializeComponent()
    {
      components = new System.ComponentModel.Container();
    }

    /// <summary>
    /// Occurs when a new project is created, including the default project 
    /// created each time Microsoft Office Project 2003 starts, and is analogous to the Open event for existing projects. 
    /// The NewProject event occurs before the new project's Activate event.
    /// </summary>
    [Category("Application"), Description("Occurs when a new project is created, including the default project created each time Microsoft Office Project 2003 starts, and is analogous to the Open event for existing projects. The NewProject event occurs before the new project's Activate event.")]
    public event OBDELIXHostActiveObject_EventHandler NewProject;
    
    /// <summary>
    /// Occurs before a task is deleted.
    /// </summary>
    [Category("Application"), Description("Occurs before a task is deleted.")]
    public event OBDELIXHostBeforeAction_EventHandler ProjectBeforeTaskDelete;
    
    /// <summary>
    /// Occurs before a resource is deleted.
    /// </summary>
    [Category("Application"), Description("Occurs before a resource is deleted.")]
    public event OBDELIXHostBeforeAction_EventHandler ProjectBeforeResourceDelete;
    
    /// <summary>
    /// Occurs before an assignment is removed or replaced.
    /// </summary>
    [Category("Application"), Description("Occurs before an assignment is removed or replaced.")]
    public event OBDELIXHostBeforeAction_EventHandler ProjectBeforeAssignmentDelete;
    
    /// <summary>
    /// Occurs before the user changes the value of a task field.
    /// </summary>
    [Category("Application"), Description("Occurs before the user changes the value of a task field.")]
    public event OBDELIXProjectBeforeChange_EventHandler ProjectBeforeTaskChange;
    
    /// <summary>
    /// Occurs before the user changes the value of a resource field.
    /// </summary>
    [Category("Application"), Description("Occurs before the user changes the value of a resource field.")]
    public event OBDELIXProjectBeforeChange_EventHandler ProjectBeforeResourceChange;
    
    /// <summary>
    /// Occurs before the user changes the value of an assignment field.
    /// </summary>
    [Category("Application"), Description("Occurs before the user changes the value of an assignment field.")]
    public event OBDELIXProjectBeforeAssignmentChange_EventHandler ProjectBeforeAssignmentChange;
    
    /// <summary>
    /// Occurs before one or more tasks are created.
    /// </summary>
    [Category("Application"), Description("Occurs before one or more tasks are created.")]
    public event OBDELIXHostBeforeAction_EventHandler ProjectBeforeTaskNew;
    
    /// <summary>
    /// Occurs before one or more resources are created.
    /// </summary>
    [Category("Application"), Description("Occurs before one or more resources are created.")]
    public event OBDELIXHostBeforeAction_EventHandler ProjectBeforeResourceNew;
    
    /// <summary>
    /// Occurs before one or more assignments are created.
    /// </summary>
    [Category("Application"), Description("Occurs before one or more assignments are created.")]
    public event OBDELIXHostBeforeAction_EventHandler ProjectBeforeAssignmentNew;
    
    /// <summary>
    /// Occurs before a project is closed.
    /// </summary>
    [Category("Application"), Description("Occurs before a project is closed.")]
    public event OBDELIXHostBeforeAction_EventHandler ProjectBeforeClose;
    
    /// <summary>
    /// Occurs before a project is printed.
    /// </summary>
    [Category("Application"), Description("Occurs before a project is printed.")]
    public event OBDELIXHostBeforeAction_EventHandler ProjectBeforePrint;
    
    /// <summary>
    /// Occurs before a project is saved.
    /// </summary>
    [Category("Application"), Description("Occurs before a project is saved.")]
    public event OBDELIXHostBeforeSave_EventHandler ProjectBeforeSave;
    
    /// <summary>
    /// Occurs after a project is calculated.
    /// </summary>
    [Category("Application"), Description("Occurs after a project is calculated.")]
    public event OBDELIXHostActiveObject_EventHandler ProjectCalculate;
    
    /// <summary>
    /// Occurs after a user clicks a different goal area in the Project Guide.
    /// </summary>
    [Category("Application"), Description("Occurs after a user clicks a different goal area in the Project Guide.")]
    public event OBDELIXProjectWindowGoalAreaChange_EventHandler WindowGoalAreaChange;
    
    /// <summary>
    /// Occurs when the selection handle is changed within a window in Project.
    /// </summary>
    [Category("Application"), Description("Occurs when the selection handle is changed within a window in Project.")]
    public event OBDELIXProjectWindowSelectionChange_EventHandler WindowSelectionChange;
    
    /// <summary>
    /// Occurs when the top pane view is changed within a window in Project.
    /// </summary>
    [Category("Application"), Description("Occurs when the top pane view is changed within a window in Project.")]
    public event OBDELIXProjectWindowBeforeViewChange_EventHandler WindowBeforeViewChange;
    
    /// <summary>
    /// Occurs after the top pane view is changed within a project window. The WindowViewChange event returns 
    /// a success argument that tells whether the view change action was successful.
    /// </summary>
    [Category("Application"), Description("Occurs after the top pane view is changed within a project window. The WindowViewChange event returns a success argument that tells whether the view change action was successful.")]
    public event OBDELIXProjectWindowViewChange_EventHandler WindowViewChange;
    
    /// <summary>
    /// Occurs when any window within Project is activated. The WindowActivate event does not occur when 
    /// the application window is activated.
    /// </summary>
    [Category("Application"), Description("Occurs when any window within Project is activated. The WindowActivate event does not occur when the application window is activated.")]
    public event OBDELIXHostActiveObject_EventHandler WindowActivate;
    
    /// <summary>
    /// Occurs when any window within Project is deactivated. The WindowDeactivate event does not occur when 
    /// the application window is deactivated.
    /// </summary>
    [Category("Application"), Description("Occurs when any window within Project is deactivated. The WindowDeactivate event does not occur when the application window is deactivated.")]
    public event OBDELIXHostActiveObject_EventHandler WindowDeactivate;
    
    /// <summary>
    /// Occurs when the user clicks the Show/Hide Project Guide button on the Project Guide toolbar to show or hide the Project Guide.
    /// </summary>
    [Category("Application"), Description("Occurs when the user clicks the Show/Hide Project Guide button on the Project Guide toolbar to show or hide the Project Guide.")]
    public event OBDELIXProjectWindowSidepaneDisplayChange_EventHandler WindowSidepaneDisplayChange;
    
    /// <summary>
    /// Occurs when a user selects different items in the Next Steps and Related Activities menu in the Project Guide.
    /// </summary>
    [Category("Application"), Description("Occurs when a user selects different items in the Next Steps and Related Activities menu in the Project Guide.")]
    public event OBDELIXProjectWindowSidepaneTaskChange_EventHandler WindowSidepaneTaskChange;
    
    /// <summary>
    /// Occurs when the Project Guide is hidden or shown.
    /// </summary>
    [Category("Application"), Description("Occurs when the Project Guide is hidden or shown.")]
    public event OBDELIXProjectWorkpaneDisplayChange_EventHandler WorkpaneDisplayChange;
    
    /// <summary>
    /// Occurs after the LoadWebBrowserControl method is called. The method loads the Web browser control inside Project, and then the event is fired.
    /// </summary>
    [Category("Application"), Description("Occurs after the LoadWebBrowserControl method is called. The method loads the Web browser control inside Project, and then the event is fired.")]
    public event OBDELIXProjectLoadWebPage_EventHandler LoadWebPage;
    
    /// <summary>
    /// Occurs after a project has been saved.
    /// </summary>
    [Category("Application"), Description("Occurs after a project has been saved.")]
    public event System.EventHandler ProjectAfterSave;
    
    /// <summary>
    /// Occurs when a new task is created.
    /// </summary>
    [Category("Application"), Description("Occurs when a new task is created.")]
    public event OBDELIXProjectNew_EventHandler ProjectTaskNew;
    
    /// <summary>
    /// Occurs when a new resource is created.
    /// </summary>
    [Category("Application"), Description("Occurs when a new resource is created.")]
    public event OBDELIXProjectNew_EventHandler ProjectResourceNew;
    
    /// <summary>
    /// Occurs when a new assignment is created.
    /// </summary>
    [Category("Application"), Description("Occurs when a new assignment is created.")]
    public event OBDELIXProjectNew_EventHandler ProjectAssignmentNew;
    
    /// <summary>
    /// Occurs before a baseline is saved. Uses the EventInfo object parameter.
    /// </summary>
    [Category("Application"), Description("Occurs before a baseline is saved. Uses the EventInfo object parameter.")]
    public event OBDELIXProjectBeforeSaveBaseline_EventHandler ProjectBeforeSaveBaseline;
    
    /// <summary>
    /// Occurs before a baseline is cleared. Uses the EventInfo object parameter.
    /// </summary>
    [Category("Application"), Description("Occurs before a baseline is cleared. Uses the EventInfo object parameter.")]
    public event OBDELIXProjectBeforeClearBaseline_EventHandler ProjectBeforeClearBaseline;
    
    /// <summary>
    /// Occurs before a project is closed. Uses the EventInfo object parameter.
    /// </summary>
    [Category("Application"), Description("Occurs before a project is closed. Uses the EventInfo object parameter.")]
    public event OBDELIXProjectInfo_EventHandler ProjectBeforeClose2;
    
    /// <summary>
    /// Occurs before a project is printed. Uses the EventInfo object parameter.
    /// </summary>
    [Category("Application"), Description("Occurs before a project is printed. Uses the EventInfo object parameter.")]
    public event OBDELIXProjectInfo_EventHandler ProjectBeforePrint2;
    
    /// <summary>
    /// Occurs before a project is saved. Uses the EventInfo object parameter.
    /// </summary>
    [Category("Application"), Description("Occurs before a project is saved. Uses the EventInfo object parameter.")]
    public event OBDELIXProjectBeforeSave2_EventHandler ProjectBeforeSave2;
    
    /// <summary>
    /// Occurs before a task is deleted. Uses the EventInfo object parameter.
    /// </summary>
    [Category("Application"), Description("Occurs before a task is deleted. Uses the EventInfo object parameter.")]
    public event OBDELIXProjectInfo_EventHandler ProjectBeforeTaskDelete2;
    
    /// <summary>
    /// Occurs before a resource is deleted. Uses the EventInfo object parameter.
    /// </summary>
    [Category("Application"), Description("Occurs before a resource is deleted. Uses the EventInfo object parameter.")]
    public event OBDELIXProjectInfo_EventHandler ProjectBeforeResourceDelete2;
    
    /// <summary>
    /// Occurs before an assignment is removed or replaced. Uses the EventInfo object parameter.
    /// </summary>
    [Category("Application"), Description("Occurs before an assignment is removed or replaced. Uses the EventInfo object parameter.")]
    public event OBDELIXProjectInfo_EventHandler ProjectBeforeAssignmentDelete2;
    
    /// <summary>
    /// Occurs before the user changes the value of a task field. Uses the EventInfo object parameter.
    /// </summary>
    [Category("Application"), Description("Occurs before the user changes the value of a task field. Uses the EventInfo object parameter.")]
    public event OBDELIXProjectBeforeTaskChange2_EventHandler ProjectBeforeTaskChange2;
    
    /// <summary>
    /// Occurs before the user changes the value of a resource field. Uses the EventInfo object parameter.
    /// </summary>
    [Category("Application"), Description("Occurs before the user changes the value of a resource field. Uses the EventInfo object parameter.")]
    public event OBDELIXProjectBeforeResourceChange2_EventHandler ProjectBeforeResourceChange2;
    
    /// <summary>
    /// Occurs before the user changes the value of an assignment field. Uses the EventInfo object parameter.
    /// </summary>
    [Category("Application"), Description("Occurs before the user changes the value of an assignment field. Uses the EventInfo object parameter.")]
    public event OBDELIXProjectBeforeAssignmentChange2_EventHandler ProjectBeforeAssignmentChange2;
    
    /// <summary>
    /// Occurs before one or more tasks are created. Uses the EventInfo object parameter.
    /// </summary>
    [Category("Application"), Description("Occurs before one or more tasks are created. Uses the EventInfo object parameter.")]
    public event OBDELIXProjectInfo_EventHandler ProjectBeforeTaskNew2;
    
    /// <summary>
    /// Occurs before one or more resources are created. Uses the EventInfo object parameter.
    /// </summary>
    [Category("Application"), Description("Occurs before one or more resources are created. Uses the EventInfo object parameter.")]
    public event OBDELIXProjectInfo_EventHandler ProjectBeforeResourceNew2;
    
    /// <summary>
    /// Occurs before one or more assignments are created. Uses the EventInfo object parameter.
    /// </summary>
    [Category("Application"), Description("Occurs before one or more assignments are created. Uses the EventInfo object parameter.")]
    public event OBDELIXProjectInfo_EventHandler ProjectBeforeAssignmentNew2;
    
    /// <summary>
    /// Occurs before Project exits.
    /// </summary>
    [Category("Application"), Description("Occurs before Project exits.")]
    public event OBDELIXProjectBeforeClose_EventHandler ApplicationBeforeClose;

    /// <summary>
    /// Hidden from the property grid because it is a fixed identifier, not a setting.
    /// </summary>
    [Browsable(false)]
    public override string ClassName
    {
      // A constant, so every instance reports the same name.
      get { return "Microsoft Project Events"; }
    }

    /// <summary>
    /// Each Do method follows the same pattern. When nothing is subscribed it returns at once.
    /// Otherwise it raises the event and routes any handler exception to AddinModule.DoError, so no
    /// exception ever leaves the method.
    /// </summary>
    internal void DoNewProject(object project)
    {
      if (null != this.NewProject)
        try
        {
          this.NewProject(this, project);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// Raises ProjectBeforeTaskDelete. On return, cancel holds the last Cancel value the handlers
    /// set, or its original value when there are no handlers or one of them throws.
    /// </summary>
    internal void DoProjectBeforeTaskDelete(object task, ref bool cancel)
    {
      if (null != this.ProjectBeforeTaskDelete)
        try
        {
          // The args start from the incoming cancel value, so a handler that leaves Cancel alone
          // keeps whatever the caller already decided. All subscribers share this one args object,
          // so a later handler sees, and can undo, the Cancel set by an earlier one.
          OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(task, cancel);
          this.ProjectBeforeTaskDelete(this, eventArgs);
          // Copied back only after every handler has returned. If a handler throws, this line is
          // skipped and cancel keeps the value it had on entry, so a failing handler can never
          // cancel the deletion.
          cancel = eventArgs.Cancel;
        }
        catch (Exception ex)
        {
          // A handler exception is wrapped and handed to the add-in's error handling instead of
          // reaching the caller. Handlers after the one that threw are not invoked.
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// Same cancel rules as DoProjectBeforeTaskDelete: the value is seeded from the caller and
    /// written back only when every handler completes.
    /// </summary>
    internal void DoProjectBeforeResourceDelete(object resource, ref bool cancel)
    {
      if (null != this.ProjectBeforeResourceDelete)
        try
        {
          // The shared args object carries the caller's cancel value into the handlers.
          OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(resource, cancel);
          this.ProjectBeforeResourceDelete(this, eventArgs);
          cancel = eventArgs.Cancel;
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// Same cancel rules as DoProjectBeforeTaskDelete, applied to assignments.
    /// </summary>
    internal void DoProjectBeforeAssignmentDelete(object assignment, ref bool cancel)
    {
      if (null != this.ProjectBeforeAssignmentDelete)
        try
        {
          OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(assignment, cancel);
          this.ProjectBeforeAssignmentDelete(this, eventArgs);
          cancel = eventArgs.Cancel;
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// Besides the task, handlers get the field and the proposed new value. The cancel result is
    /// written back only when no handler throws.
    /// </summary>
    internal void DoProjectBeforeTaskChange(object task, OBDELIXField pjField, object newVal, ref bool cancel)
    {
      if (null != this.ProjectBeforeTaskChange)
        try
        {
          // The new value is passed on as received, so handlers see it before the change is
          // applied.
          OBDELIXProjectBeforeChangeEventArgs eventArgs = new OBDELIXProjectBeforeChangeEventArgs(task, pjField, newVal, cancel);
          this.ProjectBeforeTaskChange(this, eventArgs);
          cancel = eventArgs.Cancel;
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// Same as DoProjectBeforeTaskChange, but for a resource. It raises
    /// ProjectBeforeResourceChange.
    /// </summary>
    internal void DoProjectBeforeResourceChange(object resource, OBDELIXField pjField, object newVal, ref bool cancel)
    {
      if (null != this.ProjectBeforeResourceChange)
        try
        {
          OBDELIXProjectBeforeChangeEventArgs eventArgs = new OBDELIXProjectBeforeChangeEventArgs(resource, pjField, newVal, cancel);
          this.ProjectBeforeResourceChange(this, eventArgs);
          cancel = eventArgs.Cancel;
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// Uses OBDELIXAssignmentField rather than OBDELIXField, so assignment handlers get their own args
    /// type.
    /// </summary>
    internal void DoProjectBeforeAssignmentChange(object assignment, OBDELIXAssignmentField pjAssignmentField, object newVal, ref bool cancel)
    {
      if (null != this.ProjectBeforeAssignmentChange)
        try
        {
          OBDELIXProjectBeforeAssignmentChangeEventArgs eventArgs = new OBDELIXProjectBeforeAssignmentChangeEventArgs(assignment, pjAssignmentField, newVal, cancel);
          this.ProjectBeforeAssignmentChange(this, eventArgs);
          cancel = eventArgs.Cancel;
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// The object passed here is the project, because the task does not exist yet. The cancel rules
    /// match DoProjectBeforeTaskDelete.
    /// </summary>
    internal void DoProjectBeforeTaskNew(object project, ref bool cancel)
    {
      if (null != this.ProjectBeforeTaskNew)
        try
        {
          OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(project, cancel);
          this.ProjectBeforeTaskNew(this, eventArgs);
          cancel = eventArgs.Cancel;
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// The project is passed because the resource does not exist yet. Cancel is seeded and written
    /// back as in the other Before methods.
    /// </summary>
    internal void DoProjectBeforeResourceNew(object project, ref bool cancel)
    {
      if (null != this.ProjectBeforeResourceNew)
        try
        {
          OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(project, cancel);
          this.ProjectBeforeResourceNew(this, eventArgs);
          cancel = eventArgs.Cancel;
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// The project is passed because the assignment does not exist yet. Cancel is seeded and
    /// written back as in the other Before methods.
    /// </summary>
    internal void DoProjectBeforeAssignmentNew(object project, ref bool cancel)
    {
      if (null != this.ProjectBeforeAssignmentNew)
        try
        {
          OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(project, cancel);
          this.ProjectBeforeAssignmentNew(this, eventArgs);
          cancel = eventArgs.Cancel;
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// Cancel is written back only on success. A throwing handler therefore cannot keep the project
    /// open.
    /// </summary>
    internal void DoProjectBeforeClose(object project, ref bool cancel)
    {
      if (null != this.ProjectBeforeClose)
        try
        {
          OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(project, cancel);
          this.ProjectBeforeClose(this, eventArgs);
          cancel = eventArgs.Cancel;
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// Same cancel rules as DoProjectBeforeClose, applied to printing.
    /// </summary>
    internal void DoProjectBeforePrint(object project, ref bool cancel)
    {
      if (null != this.ProjectBeforePrint)
        try
        {
          OBDELIXHostBeforeActionEventArgs eventArgs = new OBDELIXHostBeforeActionEventArgs(project, cancel);
          this.ProjectBeforePrint(this, eventArgs);
          cancel = eventArgs.Cancel;
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// saveAsUi goes to the handlers read-only. Only cancel is written back to the caller.
    /// </summary>
    internal void DoProjectBeforeSave(object project, bool saveAsUi, ref bool cancel)
    {
      if (null != this.ProjectBeforeSave)
        try
        {
          // The args carry both flags. Handlers can change Cancel, but saveAsUi is not copied
          // back.
          OBDELIXHostBeforeSaveEventArgs eventArgs = new OBDELIXHostBeforeSaveEventArgs(project, saveAsUi, cancel);
          this.ProjectBeforeSave(this, eventArgs);
          cancel = eventArgs.Cancel;
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// Raised after the calculation has happened, so there is nothing to cancel and no value goes
    /// back.
    /// </summary>
    internal void DoProjectCalculate(object project)
    {
      if (null != this.ProjectCalculate)
        try
        {
          this.ProjectCalculate(this, project);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// goalArea is passed as a plain int, unchanged.
    /// </summary>
    internal void DoWindowGoalAreaChange(object window, int goalArea)
    {
      if (null != this.WindowGoalAreaChange)
        try
        {
          this.WindowGoalAreaChange(this, window, goalArea);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// selType is passed on untyped, as an object.
    /// </summary>
    internal void DoWindowSelectionChange(object window, object selection, object selType)
    {
      if (null != this.WindowSelectionChange)
        try
        {
          this.WindowSelectionChange(this, window, selection, selType);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// Nothing comes back from this call. Info is passed as received, so any response has to go
    /// through that object.
    /// </summary>
    internal void DoWindowBeforeViewChange(object window, object prevView, object newView, bool projectHasViewWindow, object Info)
    {
      if (null != this.WindowBeforeViewChange)
        try
        {
          this.WindowBeforeViewChange(this, window, prevView, newView, projectHasViewWindow, Info);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// success reports how the view change turned out. Handlers cannot change it.
    /// </summary>
    internal void DoWindowViewChange(object window, object prevView, object newView, bool success)
    {
      if (null != this.WindowViewChange)
        try
        {
          this.WindowViewChange(this, window, prevView, newView, success);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    internal void DoWindowActivate(object activatedWindow)
    {
      if (null != this.WindowActivate)
        try
        {
          this.WindowActivate(this, activatedWindow);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    internal void DoWindowDeactivate(object deactivatedWindow)
    {
      if (null != this.WindowDeactivate)
        try
        {
          this.WindowDeactivate(this, deactivatedWindow);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// close is passed on unchanged, and nothing is returned to the caller.
    /// </summary>
    internal void DoWindowSidepaneDisplayChange(object window, bool close)
    {
      if (null != this.WindowSidepaneDisplayChange)
        try
        {
          this.WindowSidepaneDisplayChange(this, window, close);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// id and isGoalArea are passed through unchanged.
    /// </summary>
    internal void DoWindowSidepaneTaskChange(object window, int id, bool isGoalArea)
    {
      if (null != this.WindowSidepaneTaskChange)
        try
        {
          this.WindowSidepaneTaskChange(this, window, id, isGoalArea);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// This event carries no window, only the display state.
    /// </summary>
    internal void DoWorkpaneDisplayChange(bool displayState)
    {
      if (null != this.WorkpaneDisplayChange)
        try
        {
          this.WorkpaneDisplayChange(this, displayState);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// targetPage is in/out: handlers may replace the page to load. It is written back only when
    /// every handler returns. If one throws, the caller keeps its original page.
    /// </summary>
    internal void DoLoadWebPage(object window, ref string targetPage)
    {
      if (null != this.LoadWebPage)
      {
        try
        {
          OBDELIXProjectLoadWebPageEventArgs eventArgs = new OBDELIXProjectLoadWebPageEventArgs(window, targetPage);
          this.LoadWebPage(this, eventArgs);
          // If a handler sets TargetPage to null, null is what goes back to the caller.
          targetPage = eventArgs.TargetPage;
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
      }
    }      
    /// <summary>
    /// No project is passed, so handlers receive EventArgs.Empty.
    /// </summary>
    internal void DoProjectAfterSave()
    {
      if (null != this.ProjectAfterSave)
        try
        {
          this.ProjectAfterSave(this, EventArgs.Empty);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// id is handed to the handlers as a plain int.
    /// </summary>
    internal void DoProjectTaskNew(object project, int id)
    {
      if (null != this.ProjectTaskNew)
        try
        {
          this.ProjectTaskNew(this, project, id);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    internal void DoProjectResourceNew(object project, int id)
    {
      if (null != this.ProjectResourceNew)
        try
        {
          this.ProjectResourceNew(this, project, id);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    internal void DoProjectAssignmentNew(object project, int id)
    {
      if (null != this.ProjectAssignmentNew)
        try
        {
          this.ProjectAssignmentNew(this, project, id);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// All baseline settings are passed read-only. Any answer from the handlers can only travel
    /// through info.
    /// </summary>
    internal void DoProjectBeforeSaveBaseline(object project, bool interim, OBDELIXBaselines bl, OBDELIXSaveBaselineFrom interimCopy, OBDELIXSaveBaselineTo interimInto, bool allTasks, bool rollupToSummaryTasks, bool rollupFromSubtasks, object info)
    {
      if (null != this.ProjectBeforeSaveBaseline)
        try
        {
          this.ProjectBeforeSaveBaseline(this, project, interim, bl, interimCopy, interimInto, allTasks, rollupToSummaryTasks, rollupFromSubtasks, info);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// Same as DoProjectBeforeSaveBaseline, for clearing a baseline. Nothing is written back to the
    /// caller here.
    /// </summary>
    internal void DoProjectBeforeClearBaseline(object project, bool interim, OBDELIXBaselines bl, OBDELIXSaveBaselineTo interimFrom, bool allTasks, object info)
    {
      if (null != this.ProjectBeforeClearBaseline)
        try
        {
          this.ProjectBeforeClearBaseline(this, project, interim, bl, interimFrom, allTasks, info);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// Unlike DoProjectBeforeClose, this has no ref cancel. Handlers respond only through the info
    /// object, which is passed as is.
    /// </summary>
    internal void DoProjectBeforeClose2(object project, object info)
    {
      if (null != this.ProjectBeforeClose2)
        try
        {
          this.ProjectBeforeClose2(this, project, info);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// Info-based variant of DoProjectBeforePrint. There is no cancel copy here.
    /// </summary>
    internal void DoProjectBeforePrint2(object project, object info)
    {
      if (null != this.ProjectBeforePrint2)
        try
        {
          this.ProjectBeforePrint2(this, project, info);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// Info-based variant of DoProjectBeforeSave. saveAsUi and info are passed through unchanged.
    /// </summary>
    internal void DoProjectBeforeSave2(object project, bool saveAsUi, object info)
    {
      if (null != this.ProjectBeforeSave2)
        try
        {
          this.ProjectBeforeSave2(this, project, saveAsUi, info);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// Info-based variant of DoProjectBeforeTaskDelete. Nothing is copied back.
    /// </summary>
    internal void DoProjectBeforeTaskDelete2(object task, object info)
    {
      if (null != this.ProjectBeforeTaskDelete2)
        try
        {
          this.ProjectBeforeTaskDelete2(this, task, info);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    internal void DoProjectBeforeResourceDelete2(object resource, object info)
    {
      if (null != this.ProjectBeforeResourceDelete2)
        try
        {
          this.ProjectBeforeResourceDelete2(this, resource, info);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    internal void DoProjectBeforeAssignmentDelete2(object assigment, object info)
    {
      if (null != this.ProjectBeforeAssignmentDelete2)
        try
        {
          this.ProjectBeforeAssignmentDelete2(this, assigment, info);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// Info-based variant of DoProjectBeforeTaskChange. The field and the new value reach the
    /// handlers unchanged.
    /// </summary>
    internal void DoProjectBeforeTaskChange2(object task, OBDELIXField field, object newVal, object info)
    {
      if (null != this.ProjectBeforeTaskChange2)
        try
        {
          this.ProjectBeforeTaskChange2(this, task, field, newVal, info);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    internal void DoProjectBeforeResourceChange2(object resources, OBDELIXField field, object newVal, object info)
    {
      if (null != this.ProjectBeforeResourceChange2)
        try
        {
          this.ProjectBeforeResourceChange2(this, resources, field, newVal, info);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// Uses OBDELIXAssignmentField, matching DoProjectBeforeAssignmentChange.
    /// </summary>
    internal void DoProjectBeforeAssignmentChange2(object assigment, OBDELIXAssignmentField field, object newVal, object info)
    {
      if (null != this.ProjectBeforeAssignmentChange2)
        try
        {
          this.ProjectBeforeAssignmentChange2(this, assigment, field, newVal, info);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// The project is passed because the task does not exist yet. Any response goes through info.
    /// </summary>
    internal void DoProjectBeforeTaskNew2(object project, object info)
    {
      if (null != this.ProjectBeforeTaskNew2)
        try
        {
          this.ProjectBeforeTaskNew2(this, project, info);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    internal void DoProjectBeforeResourceNew2(object project, object info)
    {
      if (null != this.ProjectBeforeResourceNew2)
        try
        {
          this.ProjectBeforeResourceNew2(this, project, info);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    internal void DoProjectBeforeAssignmentNew2(object project, object info)
    {
      if (null != this.ProjectBeforeAssignmentNew2)
        try
        {
          this.ProjectBeforeAssignmentNew2(this, project, info);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
    /// <summary>
    /// Only info is passed, because no single project is involved when the application closes.
    /// </summary>
    internal void DoApplicationBeforeClose(object info)
    {
      if (null != this.ApplicationBeforeClose)
        try
        {
          this.ApplicationBeforeClose(this, info);
        }
        catch (Exception ex)
        {
          AddinModule.DoError(this, OBDELIXExternalException.Wrap(ex));
        }
    }      
  }
}
