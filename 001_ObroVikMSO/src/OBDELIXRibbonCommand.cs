/*
 * Lets an add-in take over a built-in Office Ribbon control rather than add a new one. The command
 * keeps its ribbon mask, ids and enabled state in the base class's interface members and builds a
 * "command" element. That element's attributes give Office callback names, chosen by the kind of
 * control being repurposed. When an action reaches the control, the base class forwards it to
 * DoInternalAction. DoInternalAction raises OnAction with a cancel flag and copies that flag into
 * CancelDefault. Exceptions from handlers are caught and reported to the attached module, and the
 * command never holds child controls or items.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Drawing.Design;
namespace ObroVik.MSO
{
  [ToolboxBitmap(typeof(OBDELIXRibbonCommand), "RibbonCommand.bmp"), DesignTimeVisible(true), ComVisible(false), ToolboxItem(false)]
  public class OBDELIXRibbonCommand : ObroVik.MSO.OBDELIXRibbonCustomControl
  {
    /// <summary>
    /// Handlers get the sender, the Office control and the pressed state taken from the action
    /// args, plus a fresh cancel args object whose Cancel value is read back after they return.
    /// </summary>
    [Description("Occurs when the user clicks on the overridden control or presses the key combination associated with the control.")]
    public event ObroVik.MSO.OBDELIXRibbonCommand_EventHandler OnAction;

    private bool disposed = false;
    private System.ComponentModel.Container components = null;
    /// <summary>
    /// Chooses which onAction callback name GetAttributes writes; it is a plain field, so changing
    /// it does not invalidate the ribbon and only matters when attributes are next built.
    /// </summary>
    private ObroVik.MSO.OBDELIXRibbonCommandTarget actionTarget = ObroVik.MSO.OBDELIXRibbonCommandTarget.Button;
    /// <summary>
    /// Set while OnAction handlers run, so an action that reaches this same command during a
    /// handler is ignored instead of raising OnAction again.
    /// </summary>
    private bool inUse = false;

    public OBDELIXRibbonCommand(IContainer container)
		{
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
			container.Add(this);
			InitializeComponent();
		}

    public OBDELIXRibbonCommand()
		{
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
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

    /// <summary>
    /// The flag only guards this class's own work; base.Dispose is still called every time and
    /// removes the control from its owning collection on the first disposing call.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
    
      if (disposing && !this.disposed)
      {
        this.disposed = true;
      }

      base.Dispose(disposing);
    }

    /// <summary>
    /// Forwards to the base interface setter, which also pushes the mask to child controls; for a
    /// command there are none, because GetControls returns null.
    /// </summary>
    [BrowsableAttribute(true), TypeConverter(typeof(OBDELIXRibbonsConvertor)), Editor(typeof(OBDELIXRibbonsEditor), typeof(UITypeEditor)), Description("Ribbon types for which the Ribbon Command works."), DefaultValue(ObroVik.MSO.OBDELIXRibbons.msrOutlookMailRead |
      ObroVik.MSO.OBDELIXRibbons.msrOutlookMailCompose |
      ObroVik.MSO.OBDELIXRibbons.msrExcelWorkbook |
      ObroVik.MSO.OBDELIXRibbons.msrWordDocument |
      ObroVik.MSO.OBDELIXRibbons.msrAccessDatabase |
      ObroVik.MSO.OBDELIXRibbons.msrPowerPointPresentation)]
    public OBDELIXRibbons Ribbons
    {
      get { return this.AsRibbon.Ribbons; }
      set { this.AsRibbon.Ribbons = value; }
    }

    [BrowsableAttribute(true), Description("A string value representing the Id of the overridden control."), DefaultValue("")]
    public String Id
    {
      get { return this.AsRibbon.Id; }
      set { this.AsRibbon.Id = value; }
    }

    [BrowsableAttribute(true), Description("A string value representing the Id of the overridden built-in Ribbon control."), DefaultValue("")]
    public String IdMso
    {
      get { return this.AsRibbon.IdMso; }
      set { this.AsRibbon.IdMso = value; }
    }

    [BrowsableAttribute(true), Description("True if the overridden control is enabled."), DefaultValue(true)]
    public bool Enabled
    {
      get { return this.AsRibbon.Enabled; }
      set { this.AsRibbon.Enabled = value; }
    }

    [BrowsableAttribute(true), Description("The type of the Ribbon control that is overridden."), DefaultValue(ObroVik.MSO.OBDELIXRibbonCommandTarget.Button)]
    public OBDELIXRibbonCommandTarget ActionTarget
    {
      get { return this.actionTarget; }
      set { this.actionTarget = value; }
    }

    protected override string GetXmlType()
    {
      return "command"; 
    }

    protected override void DoInternalAction(ObroVik.MSO.OBDELIXRibbonOnActionEventArgs e)
    {
        // With no handler attached, or while a handler is already running, nothing happens and
        // CancelDefault keeps whatever value the caller gave it.
        if (this.OnAction != null && !this.inUse)
        {
        this.inUse = true;
        try
        {
          ObroVik.MSO.OBDELIXCancelEventArgs eventArgs = new ObroVik.MSO.OBDELIXCancelEventArgs();
          this.OnAction(this, e.Control, e.Pressed, eventArgs);
          // Hands the handler's cancel decision back to the caller, which can then decide whether
          // the built-in action still runs.
          e.CancelDefault = eventArgs.Cancel;
        }
        catch (System.Exception ex)
        {
          // Exceptions are wrapped and passed to the attached module's DoError instead of
          // propagating, which needs a module to be attached.
          this.AsRibbon.OBDELIXModule.DoError(this, ObroVik.MSO.OBDELIXExternalException.Wrap(ex));
        }
        finally 
        {
          // Cleared in finally so that a throwing handler does not leave the command ignoring
          // every later action.
          this.inUse = false;
        }
      }
    }

    protected override System.Collections.SortedList GetAttributes()
    {
      System.Collections.SortedList attributes = new System.Collections.SortedList();

      // The built-in control is referred to only by idMso; no id, label or insert position is
      // written for a command.
      attributes["idMso"] = this.AsRibbon.IdMso;

      attributes["getEnabled"] = "getEnabled_Callback"; 

      // CheckBox and ToggleButton share the state callback, while Button uses the common one; for
      // any other enum value no onAction attribute is written at all.
      switch (this.actionTarget)
      {
        case ObroVik.MSO.OBDELIXRibbonCommandTarget.Button:
          attributes["onAction"] = "onActionCommonRepurposed_Callback";
          break;
        case ObroVik.MSO.OBDELIXRibbonCommandTarget.CheckBox:
          attributes["onAction"] = "onActionStateRepurposed_Callback";
          break;
        case ObroVik.MSO.OBDELIXRibbonCommandTarget.ToggleButton:
          attributes["onAction"] = "onActionStateRepurposed_Callback";
          break;
      }

      return attributes; 
    }

    /// <summary>
    /// A command is a leaf with no root, controls or items, so IsControlAllowed on it always
    /// returns false.
    /// </summary>
    protected override ObroVik.MSO.OBDELIXRibbonCustomControl GetRoot()
    {
      return null;
    }

    protected override ObroVik.MSO.OBDELIXRibbonControlCollection GetControls()
    {
      return null;
    }
    protected override ObroVik.MSO.OBDELIXRibbonControlCollection GetItems()
    {
      return null;
    }

  }
}
