using System;
using System.ComponentModel.Design;
using System.Windows.Forms;

namespace ObroVik.MSO{

#region Designer support

/// <summary>
/// Document designer for the additional add-in module. It checks the licence on construction,
/// offers verbs that create command bar components, and keeps image references on buttons and
/// ribbon components in step with their image lists.
/// </summary>
[System.Security.Permissions.PermissionSetAttribute(System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
[System.Security.Permissions.PermissionSetAttribute(System.Security.Permissions.SecurityAction.Assert, Name = "FullTrust")]
internal class AddinContainerDesigner : System.Windows.Forms.Design.ComponentDocumentDesigner
{
	private OBDELIXAddinAdditionalModule instance = null;
	private System.ComponentModel.Design.IComponentChangeService iComponentChangeService = null;
	private System.ComponentModel.Design.DesignerVerbCollection verbCollection = null;
	private string itemFullName = string.Empty;
	private object dteObj = null;
	protected bool changingHandled = false;

	/// <summary>
	/// The licence check runs here, so a missing DTTools class or an expired trial stops the
	/// designer from being created at all.
	/// </summary>
	public AddinContainerDesigner()
	{
    // The ProgIDs are tried in a fixed order and the first registered one wins; only when all
    // three are absent does construction fail.
    Type tRegClass = Type.GetTypeFromProgID("OBDELIXUtils.DTTools", false);
    if (tRegClass == null)
    {
      tRegClass = Type.GetTypeFromProgID("ADXVCSUtils.DTTools", false);
    }
    if (tRegClass == null)
    {
      tRegClass = Type.GetTypeFromProgID("ADXVBUtils.DTTools", false);
    }
    if (tRegClass == null)
    {
      MessageBox.Show("Class DTTools is not registered.", "ObroVik .NET", MessageBoxButtons.OK, MessageBoxIcon.Error);
      throw new Exception("Class DTTools is not registered.");
    }

    object objRegForm = System.Activator.CreateInstance(tRegClass);
    try
    {
      int i = Convert.ToInt32(objRegForm.GetType().InvokeMember("IsRegistered", System.Reflection.BindingFlags.InvokeMethod, null, objRegForm, null));

      // Only status 2 blocks the designer. Any other value, including unknown ones, lets
      // construction continue.
      if (i == 2)
      {
        MessageBox.Show("The trial period of ObroVik .NET is expired.", "ObroVik .NET", MessageBoxButtons.OK, MessageBoxIcon.Error);
        throw new Exception("ObroVik library is not activated.");
      }
    }
    finally
    {
      // The finally block releases the COM object even when the expired-trial exception is thrown.
      if (objRegForm != null)
      {
        Globals.ReleaseComObject(objRegForm);
        objRegForm = null;
      }
    }
	}

	public string ItemFullName
	{
		get
		{
			return this.itemFullName;
		}
	}

	public object DTEObj
	{
		get
		{
			return this.dteObj;
		}
	}

	/// <summary>
	/// Scans the running object table for the Visual Studio automation object of this process and
	/// leaves it in dteObj. If nothing matches, dteObj keeps the last object fetched by the loop,
	/// not null.
	/// </summary>
	internal void GetDTE()
	{
    int iFetched;
    System.Runtime.InteropServices.UCOMIRunningObjectTable lRunningObjectTable;
    System.Runtime.InteropServices.UCOMIEnumMoniker prefixEnum;
    System.Runtime.InteropServices.UCOMIBindCtx prefixCtx;
    string displayName;
    int dwProcessId = 0;

    Win32.GetRunningObjectTable(0, out lRunningObjectTable);
    lRunningObjectTable.EnumRunning(out prefixEnum);
    prefixEnum.Reset();
    System.Runtime.InteropServices.UCOMIMoniker[] rgelt = new System.Runtime.InteropServices.UCOMIMoniker[1];
    bool bMainWindowException = false;

    string sPID = System.Diagnostics.Process.GetCurrentProcess().Id.ToString();

    try
    {
      // The main window handle is narrowed to an int and later compared with the HWnd from the
      // solution's DTE. If reading it throws, the first .sln entry found is accepted instead.
      dwProcessId = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle.ToInt32();
    }
    catch
    {
      bMainWindowException = true;
    }

    while (prefixEnum.Next(1, rgelt, out iFetched) == 0)
    {
      Win32.CreateBindCtx(0, out prefixCtx);
      rgelt[0].GetDisplayName(prefixCtx, null, out displayName);
      // Each entry is fetched before the name test because the .sln branch reads Parent from it,
      // so dteObj changes on every step of the scan.
      lRunningObjectTable.GetObject(rgelt[0], out this.dteObj);

      // A DTE entry counts only when its display name ends with this process id, so other running
      // instances of the IDE are skipped.
      if (displayName.StartsWith("!VisualStudio.DTE") && displayName.EndsWith(sPID))
      {
        lRunningObjectTable.GetObject(rgelt[0], out this.dteObj);
        return;
      }
      else if (System.IO.Path.HasExtension(displayName) && ObroVik.MSO.Globals.CompareOBDELIXStrings(System.IO.Path.GetExtension(displayName), ".sln"))
      {
        object dteObj = this.dteObj.GetType().InvokeMember("Parent", System.Reflection.BindingFlags.GetProperty, null, this.dteObj, null);
        object objTemp = dteObj.GetType().InvokeMember("MainWindow", System.Reflection.BindingFlags.GetProperty, null, dteObj, null);
        int iTemp = Convert.ToInt32
          (
          objTemp.GetType().InvokeMember("HWnd", System.Reflection.BindingFlags.GetProperty, null, objTemp, null)
          );

        // Equal handles show that the solution belongs to this IDE's main window. The solution's
        // Parent is then kept as the DTE.
        if(dwProcessId == iTemp || bMainWindowException)
          {
            this.dteObj = dteObj;
            return;
        }
      }
    }
}

	/// <summary>
	/// Depth-first search of ProjectItems for a file name match. It stops at the first hit and
	/// stores the first file name of that item.
	/// </summary>
	private void ProcessItems(object rootObj, string itemName)
	{
    int i, count;
    string itemPath;
    object prItem = null;
    object prItems = null;

    try
    {
      prItems = rootObj.GetType().InvokeMember("ProjectItems", System.Reflection.BindingFlags.GetProperty, null, rootObj, null);
      count = Convert.ToInt32(prItems.GetType().InvokeMember("Count", System.Reflection.BindingFlags.GetProperty, null, prItems, null));
      // Automation collections are 1-based, so the loop runs from 1 to Count inclusive.
      for (i = 1; i <= count; i++)
      {
        prItem = null;
        try
        {
          prItem = prItems.GetType().InvokeMember("Item", System.Reflection.BindingFlags.InvokeMethod, null, prItems, new object[] { i });
          itemPath = Convert.ToString(prItem.GetType().InvokeMember("Name", System.Reflection.BindingFlags.GetProperty, null, prItem, null));
          if (Globals.CompareOBDELIXStrings(System.IO.Path.GetFileName(itemPath), itemName))
          {
            this.itemFullName = System.Convert.ToString(prItem.GetType().InvokeMember("FileNames", System.Reflection.BindingFlags.GetProperty, null, prItem, new object[] { 1 }));
            // Returning here stops the search but still runs the finally block, so the matched
            // item is released.
            return;
          }
          ProcessItems(prItem, itemName);
        }
        finally
        {
          if (prItem != null)
          {
            Globals.ReleaseComObject(prItem);
          }
        }
      }
    }
    finally
    {
      if (prItems != null)
      {
        Globals.ReleaseComObject(prItems);
      }
    }
	}

	/// <summary>
	/// Clears itemFullName first, so it stays empty when there are no active projects or no item
	/// matches. Only the first active project is searched.
	/// </summary>
	public void GetFullItemName(string itemName)
	{
    object prProject = null;
    this.itemFullName = String.Empty;
    // This uses DTEObj without a null check, so GetDTE must have found an object beforehand.
    System.Array prProjects = this.DTEObj.GetType().InvokeMember("ActiveSolutionProjects", System.Reflection.BindingFlags.GetProperty, null, this.DTEObj, null) as System.Array;
    if (prProjects.Length == 0)
    {
      return;
    }
    try
    {
      prProject = prProjects.GetValue(0);

      ProcessItems(prProject, itemName);
    }
    finally
    {
      if (prProject != null)
      {
        Globals.ReleaseComObject(prProject);
      }
    }
	}
	/// <summary>
	/// Returns the full path of the first active solution project, or an empty string when none is
	/// active.
	/// </summary>
	public string GetProjectFullName()
	{
    object prProject = null;
    String prFullName = String.Empty;
    if (this.DTEObj == null)
    {
      throw new System.ApplicationException("Error: The active process of Visual Studio is not found.");
    }
    System.Array prProjects = this.DTEObj.GetType().InvokeMember("ActiveSolutionProjects", System.Reflection.BindingFlags.GetProperty, null, this.DTEObj, null) as System.Array;
    if (prProjects.Length == 0)
    {
      return String.Empty;
    }
    try
    {
      prProject = prProjects.GetValue(0);
      prFullName = System.Convert.ToString(prProject.GetType().InvokeMember("FullName", System.Reflection.BindingFlags.GetProperty, null, prProject, null));
    }
    finally
    {
      if (prProject != null)
      {
        Globals.ReleaseComObject(prProject);
      }
    }
    return prFullName;
	}
	/// <summary>
	/// Returns the full path of the active document. The DTE must already have been located,
	/// otherwise an ApplicationException is thrown.
	/// </summary>
	public string GetActiveDocument()
	{
    object Document = null;
    String path = String.Empty;
    if (this.DTEObj == null)
    {
      throw new System.ApplicationException("Error: The active process of Visual Studio is not found.");
    }

    try
    {
      Document = this.DTEObj.GetType().InvokeMember("ActiveDocument", System.Reflection.BindingFlags.GetProperty, null, this.DTEObj, null);
      path = Convert.ToString(Document.GetType().InvokeMember("FullName", System.Reflection.BindingFlags.GetProperty, null, Document, null));
    }
    finally
    {
      if (Document != null)
      {
        Globals.ReleaseComObject(Document);
      }
    }
    return path;
	}

	public override System.ComponentModel.Design.DesignerVerbCollection Verbs
	{
		get
		{
			// The verb list is built once and cached. The order of its entries is the order shown
			// in the designer.
			if (this.verbCollection == null)
			{
				verbCollection =
					new DesignerVerbCollection(new DesignerVerb[] 
					{
						new DesignerVerb("Add Command Bar",  new EventHandler(OnVerbAddCommandBar))
						, new DesignerVerb("Add Explorer Command Bar",  new EventHandler(OnVerbAddOlExplorerCommandBar))
						, new DesignerVerb("Add Inspector Command Bar",  new EventHandler(OnVerbAddOlInspectorCommandBar))
						, new DesignerVerb("Add Built-in Control",  new EventHandler(OnVerbAddBuiltInControl))
						, new DesignerVerb("Add Shortcut",  new EventHandler(OnVerbAddShortcut))
						, new DesignerVerb("Add Outlook Bar Shortcut",  new EventHandler(OnVerbAddOlShortcut))
						, new DesignerVerb("About...",  new EventHandler(OnVerbAbout))
					}
					);
			}
			return this.verbCollection;
		}
	}

	public override void Initialize(System.ComponentModel.IComponent component)
	{
		base.Initialize(component);

		this.instance = component as OBDELIXAddinAdditionalModule;
		this.iComponentChangeService =
			GetService(typeof(System.ComponentModel.Design.IComponentChangeService)) as System.ComponentModel.Design.IComponentChangeService;
		if (this.iComponentChangeService != null)
		{
			this.iComponentChangeService.ComponentAdding +=
				new System.ComponentModel.Design.ComponentEventHandler(ComponentAdding);
			this.iComponentChangeService.ComponentChanged +=
				new System.ComponentModel.Design.ComponentChangedEventHandler(ComponentPropertyChanged);
			this.iComponentChangeService.ComponentChanging +=
				new System.ComponentModel.Design.ComponentChangingEventHandler(ComponentPropertyChanging);
			this.iComponentChangeService.ComponentRemoving +=
				new System.ComponentModel.Design.ComponentEventHandler(ComponentRemoving);
		}
	}

	/// <summary>
	/// Asks DTTools for a component type name by numeric index. The index values are fixed by the
	/// verb handlers that call this method.
	/// </summary>
	private string GetTypeName(int index)
	{
    string result = "";

    Type tRegClass = Type.GetTypeFromProgID("OBDELIXUtils.DTTools", false);
    if (tRegClass == null)
    {
      tRegClass = Type.GetTypeFromProgID("ADXVCSUtils.DTTools", false);
    }
    if (tRegClass == null)
    {
      tRegClass = Type.GetTypeFromProgID("ADXVBUtils.DTTools", false);
    }
    if (tRegClass == null)
    {
      throw new Exception("Class DTTools is not registered.");
    }

    object objRegForm = System.Activator.CreateInstance(tRegClass);
    result = System.Convert.ToString(objRegForm.GetType().InvokeMember("GetTypeName", System.Reflection.BindingFlags.InvokeMethod, null, objRegForm, new Object[] { index }));
    Globals.ReleaseComObject(objRegForm);
    objRegForm = null;

    return result;
	}

	/// <summary>
	/// Each add verb creates the component inside a designer transaction, so one undo step removes
	/// the whole creation.
	/// </summary>
	protected void OnVerbAddCommandBar(object sender, EventArgs e)
	{
		IDesignerHost designerHost = GetService(typeof(IDesignerHost)) as IDesignerHost;
		if (designerHost != null)
		{
      Type tComp = designerHost.GetType(this.GetTypeName(1));
			if(tComp != null)
			{
				using (DesignerTransaction tx = designerHost.CreateTransaction("Creating new ObroVik.MSO.OBDELIXCommandBar..."))
				{
					System.ComponentModel.IComponent component = designerHost.CreateComponent(tComp);
          System.ComponentModel.PropertyDescriptor propDesc = System.ComponentModel.TypeDescriptor.GetProperties(component)["CommandBarName"];
					if ((propDesc != null) && (propDesc.PropertyType == typeof(string)))
					{
						// The command bar name starts out as the site name the host just assigned,
						// which keeps names unique on the surface.
						propDesc.SetValue(component, component.Site.Name);
					}
					// Commit comes before selection, so the property grid shows the finished
					// component.
					tx.Commit();
					ISelectionService selectionService =
						GetService(typeof(ISelectionService)) as ISelectionService;
					if (selectionService != null)
					{
						selectionService.SetSelectedComponents(new System.ComponentModel.IComponent[] { component });
					}
				}
			}
		}
	}

	protected void OnVerbAddOlExplorerCommandBar(object sender, EventArgs e)
	{
		IDesignerHost designerHost = GetService(typeof(IDesignerHost)) as IDesignerHost;
		if (designerHost != null)
		{
      Type tComp = designerHost.GetType(this.GetTypeName(2));
			if(tComp != null)
			{
				using (DesignerTransaction tx = designerHost.CreateTransaction("Creating new ObroVik.MSO.OBDELIXOlExplorerCommandBar..."))
				{
					System.ComponentModel.IComponent component = designerHost.CreateComponent(tComp);
          System.ComponentModel.PropertyDescriptor propDesc = System.ComponentModel.TypeDescriptor.GetProperties(component)["CommandBarName"];
					if ((propDesc != null) && (propDesc.PropertyType == typeof(string)))
					{
						propDesc.SetValue(component, component.Site.Name);
					}
          // Explorer and inspector bars are also marked Temporary where the component has a bool
          // property of that name.
          propDesc = System.ComponentModel.TypeDescriptor.GetProperties(component)["Temporary"];
          if ((propDesc != null) && (propDesc.PropertyType == typeof(bool)))
          {
            propDesc.SetValue(component, true);
          }
					tx.Commit();
					ISelectionService selectionService =
						GetService(typeof(ISelectionService)) as ISelectionService;
					if (selectionService != null)
					{
						selectionService.SetSelectedComponents(new System.ComponentModel.IComponent[] { component });
					}
				}
			}
		}
	}

	protected void OnVerbAddOlInspectorCommandBar(object sender, EventArgs e)
	{
		IDesignerHost designerHost = GetService(typeof(IDesignerHost)) as IDesignerHost;
		if (designerHost != null)
		{
      Type tComp = designerHost.GetType(this.GetTypeName(3));
			if(tComp != null)
			{
				using (DesignerTransaction tx = designerHost.CreateTransaction("Creating new ObroVik.MSO.OBDELIXOlInspectorCommandBar..."))
				{
					System.ComponentModel.IComponent component = designerHost.CreateComponent(tComp);
          System.ComponentModel.PropertyDescriptor propDesc = System.ComponentModel.TypeDescriptor.GetProperties(component)["CommandBarName"];
					if ((propDesc != null) && (propDesc.PropertyType == typeof(string)))
					{
						propDesc.SetValue(component, component.Site.Name);
					}
          propDesc = System.ComponentModel.TypeDescriptor.GetProperties(component)["Temporary"];
          if ((propDesc != null) && (propDesc.PropertyType == typeof(bool)))
          {
            propDesc.SetValue(component, true);
          }
					tx.Commit();
					ISelectionService selectionService =
						GetService(typeof(ISelectionService)) as ISelectionService;
					if (selectionService != null)
					{
						selectionService.SetSelectedComponents(new System.ComponentModel.IComponent[] { component });
					}
				}
			}
		}
	}

	protected void OnVerbAddBuiltInControl(object sender, EventArgs e)
	{
		IDesignerHost designerHost = GetService(typeof(IDesignerHost)) as IDesignerHost;
		if (designerHost != null)
		{
      Type tComp = designerHost.GetType(this.GetTypeName(4));
			if(tComp != null)
			{
				using (DesignerTransaction tx = designerHost.CreateTransaction("Creating new ObroVik.MSO.OBDELIXBuiltInControl..."))
				{
					System.ComponentModel.IComponent component = designerHost.CreateComponent(tComp);
					tx.Commit();
					ISelectionService selectionService =
						GetService(typeof(ISelectionService)) as ISelectionService;
					if (selectionService != null)
					{
						selectionService.SetSelectedComponents(new System.ComponentModel.IComponent[] { component });
					}
				}
			}
		}
	}

	protected void OnVerbAddShortcut(object sender, EventArgs e)
	{
		IDesignerHost designerHost = GetService(typeof(IDesignerHost)) as IDesignerHost;
		if (designerHost != null)
		{
      Type tComp = designerHost.GetType(this.GetTypeName(18));
			if(tComp != null)
			{
				using (DesignerTransaction tx = designerHost.CreateTransaction("Creating new ObroVik.MSO.OBDELIXShortcut..."))
				{
					System.ComponentModel.IComponent component = designerHost.CreateComponent(tComp);
					tx.Commit();
					ISelectionService selectionService =
						GetService(typeof(ISelectionService)) as ISelectionService;
					if (selectionService != null)
					{
						selectionService.SetSelectedComponents(new System.ComponentModel.IComponent[] { component });
					}
				}
			}
		}
	}

	protected void OnVerbAddOlShortcut(object sender, EventArgs e)
	{
		IDesignerHost designerHost = GetService(typeof(IDesignerHost)) as IDesignerHost;
		if (designerHost != null)
		{
      Type tComp = designerHost.GetType(this.GetTypeName(19));
			if(tComp != null)
			{
				using (DesignerTransaction tx = designerHost.CreateTransaction("Creating new ObroVik.MSO.OBDELIXOlBarShortcutManager..."))
				{
					System.ComponentModel.IComponent component = designerHost.CreateComponent(tComp);
					tx.Commit();
					ISelectionService selectionService =
						GetService(typeof(ISelectionService)) as ISelectionService;
					if (selectionService != null)
					{
						selectionService.SetSelectedComponents(new System.ComponentModel.IComponent[] { component });
					}
				}
			}
		}
	}

  private int IsRegistered()
  {
    int result = 0;
    Type tRegClass = Type.GetTypeFromProgID("OBDELIXUtils.DTTools", false);
    if (tRegClass == null)
    {
      tRegClass = Type.GetTypeFromProgID("ADXVCSUtils.DTTools", false);
    }
    if (tRegClass == null)
    {
      tRegClass = Type.GetTypeFromProgID("ADXVBUtils.DTTools", false);
    }
    if (tRegClass == null)
    {
      throw new Exception("Class DTTools is not registered.");
    }

    object objRegForm = System.Activator.CreateInstance(tRegClass);
    result = Convert.ToInt32(objRegForm.GetType().InvokeMember("IsRegistered", System.Reflection.BindingFlags.InvokeMethod, null, objRegForm, null));
    Globals.ReleaseComObject(objRegForm);
    objRegForm = null;
    return result;
  }

	/// <summary>
	/// Shows the About box with a status text from DTTools. Status 0 shows Registered and status 1
	/// shows Trial; any other value leaves the dialog's default status.
	/// </summary>
	protected virtual void OnVerbAbout(object sender, EventArgs e)
	{
		About dialogAbout = new About();
		if (dialogAbout != null)
		{
      int status = this.IsRegistered();
      if (status == 0)
      {
        dialogAbout.Status = "Registered";
      }
      else if (status == 1)
      {
        dialogAbout.Status = "Trial";
      }
      dialogAbout.ShowDialog();
			dialogAbout.Dispose();
		}
	}

	/// <summary>
	/// Records only whether a member change on a command bar is under way. The flag is reset on
	/// every change notification.
	/// </summary>
	protected virtual void ComponentPropertyChanging(Object sender, ComponentChangingEventArgs e)
	{
		changingHandled = false;
		if (((e.Member != null) && (e.Component is OBDELIXCommandBar)))
		{
			changingHandled = true;
		}
	}

	/// <summary>
	/// When an image list changes, any button or ribbon component whose image index is now past its
	/// end is reset to -1. For example, index 5 with 5 images left becomes -1.
	/// </summary>
	protected virtual void ComponentPropertyChanged(Object sender, ComponentChangedEventArgs e)
	{
		if (e.Component is ImageList)
		{
      OBDELIXCommandBarButton buttonObj;
      IADXRibbonComponent ribbonComponent;
      System.ComponentModel.IComponent component;
      for (int i = 0; i < this.instance.Container.Components.Count; i++)
      {
        component = instance.Container.Components[i];
        if (component is OBDELIXCommandBarButton)
        {
          buttonObj = component as OBDELIXCommandBarButton;
          if ((buttonObj.ImageList != null) && e.Component.Equals(buttonObj.ImageList) && buttonObj.Image >= buttonObj.ImageList.Images.Count)
          {
            buttonObj.Image = -1;
          }
        }
        else if (component is IADXRibbonComponent)
        {
          ribbonComponent = component as IADXRibbonComponent;
          if ((ribbonComponent.ImageList != null) && e.Component.Equals(ribbonComponent.ImageList) && ribbonComponent.Image >= ribbonComponent.ImageList.Images.Count)
          {
            ribbonComponent.Image = -1;
          }
        }
      }
		}
	}

	/// <summary>
	/// Clears ImageList on components that point to an image list being removed, so no reference to
	/// a deleted component remains.
	/// </summary>
	protected virtual void ComponentRemoving(Object sender, ComponentEventArgs e)
	{
		if ((e.Component is ImageList))
		{
      OBDELIXCommandBarButton buttonObj;
      IADXRibbonComponent ribbonComponent;
      System.ComponentModel.IComponent component;
      for (int i = 0; i < this.instance.Container.Components.Count; i++)
      {
        component = instance.Container.Components[i];
        if (component is OBDELIXCommandBarButton)
        {
          buttonObj = component as OBDELIXCommandBarButton;
          if ((buttonObj.ImageList != null) && e.Component.Equals(buttonObj.ImageList))
          {
            buttonObj.ImageList = null;
          }
        }
        else if (component is IADXRibbonComponent)
        {
          ribbonComponent = component as IADXRibbonComponent;
          if ((ribbonComponent.ImageList != null) && e.Component.Equals(ribbonComponent.ImageList))
          {
            ribbonComponent.ImageList = null;
          }
        }
      }
		}
	}

	/// <summary>
	/// Blocks app-event components and any component whose ToString contains
	/// OBDELIXControlAdapter. Throwing here cancels the add.
	/// </summary>
	protected virtual void ComponentAdding(Object sender, ComponentEventArgs e)
	{
		if (e.Component is OBDELIXBaseAppEvents)
		{
			throw new Exception("It isn't possible to place the ObroVik.MSO.OBDELIXBaseAppEvents based components here!");
		}
		if (Globals.IndexOfOBDELIXString(e.Component.ToString(), "OBDELIXControlAdapter") >= 0)
		{
			throw new Exception("It isn't possible to place the OBDELIXControlAdapter based components here!");
		}
	}

	protected override void Dispose(bool disposing)
	{
		// Unsubscribes only on an explicit dispose, because only the handlers added in Initialize
		// are removed here.
		if (disposing && iComponentChangeService != null)
		{
			iComponentChangeService.ComponentChanged -=
				new System.ComponentModel.Design.ComponentChangedEventHandler(ComponentPropertyChanged);
			iComponentChangeService.ComponentChanging -=
				new System.ComponentModel.Design.ComponentChangingEventHandler(ComponentPropertyChanging);
			iComponentChangeService.ComponentAdding -=
				new System.ComponentModel.Design.ComponentEventHandler(ComponentAdding);
			iComponentChangeService.ComponentRemoving -=
				new System.ComponentModel.Design.ComponentEventHandler(ComponentRemoving);
		}
		base.Dispose(disposing);
	}
}
#endregion
}
