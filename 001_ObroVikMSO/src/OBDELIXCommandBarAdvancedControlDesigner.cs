/*
 * Designer for OBDELIXCommandBarAdvancedControl. It refuses placement unless the design root is an
 * add-in module or an additional module, and it increments the control's UpdateCounter each time
 * the change service reports a change to that control. Handlers attached in Initialize are
 * detached in Dispose.
 */
namespace ObroVik.MSO{

#region Designer support

[System.Security.Permissions.PermissionSetAttribute(System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
[System.Security.Permissions.PermissionSetAttribute(System.Security.Permissions.SecurityAction.Assert, Name = "FullTrust")]
internal class OBDELIXCommandBarAdvancedControlDesigner : System.ComponentModel.Design.ComponentDesigner
{
  private OBDELIXCommandBarAdvancedControl commandBarControl = null;
  private System.ComponentModel.Design.IComponentChangeService iComponentChangeService = null;
  
  public OBDELIXCommandBarAdvancedControlDesigner()
  {
  }

  /// <summary>
  /// Throwing here cancels placement; the root check runs before any handler is attached.
  /// </summary>
  public override void Initialize(System.ComponentModel.IComponent component)
  {
    base.Initialize(component);

    System.ComponentModel.Design.IDesignerHost designerHost = GetService(typeof(System.ComponentModel.Design.IDesignerHost)) as System.ComponentModel.Design.IDesignerHost;
    commandBarControl = component as ObroVik.MSO.OBDELIXCommandBarAdvancedControl;
    if (!(designerHost.RootComponent is ObroVik.MSO.OBDELIXAddinModule || designerHost.RootComponent is ObroVik.MSO.OBDELIXAddinAdditionalModule))
    {
      throw new System.Exception("It isn't possible to place the OBDELIXCommandBarAdvancedControl component here!");
    }
    
    iComponentChangeService = 
      GetService(typeof(System.ComponentModel.Design.IComponentChangeService)) as System.ComponentModel.Design.IComponentChangeService;

    if (iComponentChangeService != null)
    {
      iComponentChangeService.ComponentChanged += 
        new System.ComponentModel.Design.ComponentChangedEventHandler(ComponentPropertyChanged);
      iComponentChangeService.ComponentRemoved += 
        new System.ComponentModel.Design.ComponentEventHandler(ComponentRemoved);
    }
  }

  public void ComponentRemoved(object sender, System.ComponentModel.Design.ComponentEventArgs e)
  {
  }

  /// <summary>
  /// Counts changes to this designer's own control only; changes to other components, reported by
  /// the same service, are ignored.
  /// </summary>
  public void ComponentPropertyChanged(object sender, System.ComponentModel.Design.ComponentChangedEventArgs e)
  {
    if (this.commandBarControl == e.Component)
    {
      this.commandBarControl.UpdateCounter += 1;
    }
  }

  /// <summary>
  /// Detaches the handlers whether or not disposing is true, then defers to the base.
  /// </summary>
  protected override void Dispose(bool disposing)
  {
    if (iComponentChangeService != null)
    {
      iComponentChangeService.ComponentChanged -= 
        new System.ComponentModel.Design.ComponentChangedEventHandler(ComponentPropertyChanged);
      iComponentChangeService.ComponentRemoved -= 
        new System.ComponentModel.Design.ComponentEventHandler(ComponentRemoved);
    }
    
    base.Dispose(disposing);
  }
}
#endregion
}
