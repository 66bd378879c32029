/*
 * Defines a ribbon toggle button that keeps a pressed state and raises OnAction when its action is
 * invoked. Its image, description, size, pressed and show-image properties write straight through
 * to the AsRibbon object. GetAttributes reads that object to build the XML attribute list and
 * names callbacks for values that are fetched at run time. The owner of the containing collection
 * decides some attributes: getVisible is dropped inside a split button, and getSize is dropped
 * inside a menu, split button or button group. DoInternalAction runs the handlers behind a
 * reentrancy flag and sends any handler exception to the module's DoError.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Collections;
using System.Drawing;
using System.Drawing.Design;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ObroVik.MSO {

[ToolboxItem(false)]
[DesignTimeVisible(false)]
[ComVisible(false)]
public class OBDELIXRibbonToggleButton : OBDELIXRibbonCustomControl {
  /// <summary>
  /// The backing delegate for OnAction. The add and remove accessors are synchronized, which locks
  /// on the instance, so concurrent subscribe calls do not lose handlers.
  /// </summary>
  private OBDELIXRibbonOnAction_EventHandler onActionState;
  [Description("")]
  public event OBDELIXRibbonOnAction_EventHandler OnAction {
    [MethodImpl(MethodImplOptions.Synchronized)]
    add {
      onActionState += value; 
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    remove {
      onActionState -= value;
    }			
  }

  private bool disposed = false;
  private System.ComponentModel.Container components = null;
  /// <summary>
  /// True while handlers are running; DoInternalAction ignores any action that arrives during that
  /// time.
  /// </summary>
  private bool inUse = false;

  public OBDELIXRibbonToggleButton(IContainer container) {
    container.Add(this);
    InitializeComponent();
  }

  public OBDELIXRibbonToggleButton() {
    InitializeComponent();
  }

  /// <summary>
  /// Only the flag is set, because the button owns no collection.
  /// </summary>
  protected override void Dispose(bool disposing) {
    if (disposing && !disposed) {
      disposed = true;
    }
    base.Dispose(disposing);
  }

  #region Component Designer generated code
  /// <summary> 
  /// Required method for Designer support - do not modify 
  /// the contents of this method with the code editor.
  /// </summary>
  private void InitializeComponent() {
    components = new System.ComponentModel.Container();
  }
  #endregion

  #region Public properties
  #region For Designer
  /// <summary>
  /// The default of -1 means no image index; GetAttributes adds getImage only for values 0 or
  /// greater.
  /// </summary>
  [RefreshProperties(RefreshProperties.Repaint)]
  [DefaultValue(-1)]
  [Description("Specifies the bitmap that appears on the ribbon control.")]
  [Editor(typeof(OBDELIXImageIndexEditor), typeof(UITypeEditor))]
  #endregion
  [TypeConverter(typeof(AdvancedImageIndexConverter))]
  [Browsable(true)]
  public int Image {
    get {
      return AsRibbon.Image;
    }
    set {
      AsRibbon.Image = value;
    }
  }

  #region For Designer
  [RefreshProperties(RefreshProperties.Repaint)]
  [DefaultValue("")]
  [Description("")]
  #endregion
  [Browsable(true)]
  public string ImageMso {
    get {
      return AsRibbon.ImageMso;
    }
    set {
      AsRibbon.ImageMso = value;
    }
  }

  #region For Designer
  [Description("")]
  [DefaultValue("")]
  #endregion
  [Browsable(true)]
  public string Description {
    get {
      return AsRibbon.Description;
    }
    set {
      AsRibbon.Description = value;
    }
  }

  #region For Designer
  [Description("")]
  [DefaultValue(false)]
  #endregion
  [Browsable(true)]
  public bool ShowImage {
    get {
      return AsRibbon.ShowImage;
    }
    set {
      AsRibbon.ShowImage = value;
    }
  }

  #region For Designer
  /// <summary>
  /// Stored on AsRibbon; the value reaches the host through the getPressed callback named in
  /// GetAttributes.
  /// </summary>
  [Description("")]
  [DefaultValue(false)]
  #endregion
  [Browsable(true)]
  public bool Pressed {
    get {
      return AsRibbon.Pressed;
    }
    set {
      AsRibbon.Pressed = value;
    }
  }

  #region For Designer
  /// <summary>
  /// Has no effect inside a menu, split button or button group, because getSize is not written
  /// there.
  /// </summary>
  [Description("")]
  [DefaultValue(OBDELIXRibbonXControlSize.Regular)]
  #endregion
  [Browsable(true)]
  public OBDELIXRibbonXControlSize Size {
    get {
      return AsRibbon.Size;
    }
    set {
      AsRibbon.Size = value;
    }
  }
  #endregion

  #region Internal
  protected override string GetXmlType() {
    return "toggleButton";
  }

  /// <summary>
  /// inUse is reset in finally, so a handler that throws, whose exception is wrapped and passed to
  /// DoError, does not leave the button ignoring later actions.
  /// </summary>
  protected override void DoInternalAction(OBDELIXRibbonOnActionEventArgs e) {
    // A nested action, such as a handler that triggers the action again, is dropped rather than
    // queued.
    if (onActionState != null && !inUse) {
      inUse = true;
      try {
        onActionState(this, e);
      } 
      catch (Exception ex) {
        AsRibbon.OBDELIXModule.DoError(this, OBDELIXExternalException.Wrap(ex));
      }
      finally {
        inUse = false;
      }
    }
  }

  protected override SortedList GetAttributes() {
    SortedList list = new SortedList();
    IADXRibbonComponent ribbonObject = AsRibbon;

    // Checked before the BuiltIn test, so built-in toggle buttons inside a split button also get
    // no getVisible.
    if (!(ribbonObject.Collection.Owner is OBDELIXRibbonSplitButton)) {
      list["getVisible"] = "getVisible_Callback";
    }
    if (ribbonObject.BuiltIn) {
      list["idMso"] = ribbonObject.Id;
    } else {
      // With namespaces on, the id is qualified by the ProgID. For example, ProgID "A.B" and Id
      // "t1" give idQ "A.B:t1".
      if (ribbonObject.Root.UseNamespace) {
        list["idQ"] = ribbonObject.OBDELIXModule.GetProgID() + ":" + ribbonObject.Id;
      } else {
        list["id"] = ribbonObject.Id;
      }

      if (ribbonObject.InsertAfterMso != string.Empty)
        list["insertAfterMso"] = ribbonObject.InsertAfterMso;
      if (ribbonObject.InsertAfterQ != string.Empty)
        list["insertAfterQ"] = ribbonObject.InsertAfterQ;
      if (ribbonObject.InsertBeforeMso != string.Empty)
        list["insertBeforeMso"] = ribbonObject.InsertBeforeMso;
      if (ribbonObject.InsertBeforeQ != string.Empty)
        list["insertBeforeQ"] = ribbonObject.InsertBeforeQ;

      // An Image of -1 skips getImage; ImageMso is checked separately and can appear alongside it.
      if (ribbonObject.Image >= 0)
        list["getImage"] = "getImage_Callback";
      if (ribbonObject.ImageMso != string.Empty)
        list["imageMso"] = ribbonObject.ImageMso;
      list["getKeytip"] = "getKeytip_Callback";
      list["getLabel"] = "getLabel_Callback";
      list["getSupertip"] = "getSuperTip_Callback";
      list["getScreentip"] = "getScreenTip_Callback";
      // getSize is written only when the owner is none of these three types.
      if (!(ribbonObject.Collection.Owner is OBDELIXRibbonMenu) && !(ribbonObject.Collection.Owner is OBDELIXRibbonSplitButton) && !(ribbonObject.Collection.Owner is OBDELIXRibbonButtonGroup))
        list["getSize"] = "getSize_Callback";
      list["getShowLabel"] = "getShowLabel_Callback";
      list["getShowImage"] = "getShowImage_Callback";
      list["getEnabled"] = "getEnabled_Callback";
      list["getDescription"] = "getDescription_Callback";
      list["getPressed"] = "getPressed_Callback";
      // This sits inside the custom branch, so a built-in toggle button gets no onAction
      // attribute.
      list["onAction"] = "onActionState_Callback";
    }
      
    return list;
  }

  /// <summary>
  /// Walks from the containing collection to its owner's root, so the button must be in a
  /// collection first.
  /// </summary>
  protected override IADXRibbonComponent GetRoot() {
    IADXRibbonComponent root = AsRibbon.Collection.Owner.Root;
    return root;
  }

  /// <summary>
  /// The toggle button is a leaf, with neither child controls nor items.
  /// </summary>
  protected override OBDELIXRibbonControlCollection GetControls() {
    return null;
  }

  protected override OBDELIXRibbonControlCollection GetItems() {
    return null;
  }
  #endregion
}
}
