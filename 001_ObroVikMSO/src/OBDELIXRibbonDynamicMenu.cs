/*
 * Defines a ribbon menu whose contents are supplied at run time through the OnCreate event rather
 * than held in a collection of child controls. DoInternalCreateMenu raises OnCreate with the
 * arguments it receives and sends any exception from a handler to the module's DoError. Image,
 * ImageMso and Description write straight through to the AsRibbon object, and GetAttributes later
 * reads them back to build the XML attribute list. Built-in menus get only idMso and getVisible.
 * Custom menus also get placement attributes, image attributes and a fixed set of callback names,
 * including getContent.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Collections;
using System.Drawing;
using System.Drawing.Design;
using System.Runtime.InteropServices;

namespace ObroVik.MSO {

[ToolboxItem(false)]
[DesignTimeVisible(false)]
[ComVisible(false)]
public class OBDELIXRibbonDynamicMenu : OBDELIXRibbonCustomControl {
  private bool disposed = false;
  private System.ComponentModel.Container components = null;
  /// <summary>
  /// Raised only from DoInternalCreateMenu; with no subscriber, a creation request does nothing.
  /// </summary>
  [Description("")]
  public event OBDELIXRibbonOnCreateMenu_EventHandler OnCreate;

  public OBDELIXRibbonDynamicMenu(IContainer container) {
    container.Add(this);
    InitializeComponent();
  }

  public OBDELIXRibbonDynamicMenu() {
    InitializeComponent();
  }

  /// <summary>
  /// Only the flag is set, because this element owns no collection to release.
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
  [DefaultValue("")]
  [Description("")]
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
  #endregion

  #region Internal
  /// <summary>
  /// A handler exception is wrapped and passed to DoError instead of propagating to the caller of
  /// this method.
  /// </summary>
  protected override void DoInternalCreateMenu(OBDELIXRibbonOnCreateMenuEventArgs e) {
    if (OnCreate != null) {
      try {
        OnCreate(this, e);
      }
      catch (Exception ex) {
        AsRibbon.OBDELIXModule.DoError(this, OBDELIXExternalException.Wrap(ex));
      }
    }
  }

  protected override string GetXmlType() {
    return "dynamicMenu";
  }

  protected override SortedList GetAttributes() {
    SortedList list = new SortedList();
    IADXRibbonComponent ribbonObject = AsRibbon;
    // This is set before the BuiltIn test, so built-in menus also get visibility through a
    // callback.
    list["getVisible"] = "getVisible_Callback";

    // Built-in menus are referenced by idMso alone; no placement, image or other callback
    // attributes are written for them.
    if (ribbonObject.BuiltIn) {
      list["idMso"] = ribbonObject.Id;
    } else {
      // With namespaces on, the id is qualified by the module's ProgID. For example, ProgID "A.B"
      // and Id "m1" give idQ "A.B:m1".
      if (ribbonObject.Root.UseNamespace) {
        list["idQ"] = ribbonObject.OBDELIXModule.GetProgID() + ":" + ribbonObject.Id;
      } else {
        list["id"] = ribbonObject.Id;
      }

      // Each placement attribute is written only when it is non-empty.
      if (ribbonObject.InsertAfterMso != string.Empty)
        list["insertAfterMso"] = ribbonObject.InsertAfterMso;
      if (ribbonObject.InsertAfterQ != string.Empty)
        list["insertAfterQ"] = ribbonObject.InsertAfterQ;
      if (ribbonObject.InsertBeforeMso != string.Empty)
        list["insertBeforeMso"] = ribbonObject.InsertBeforeMso;
      if (ribbonObject.InsertBeforeQ != string.Empty)
        list["insertBeforeQ"] = ribbonObject.InsertBeforeQ;

      // An Image of -1 skips getImage. ImageMso is checked separately, so both image attributes
      // can appear together.
      if (ribbonObject.Image >= 0)
        list["getImage"] = "getImage_Callback";
      if (ribbonObject.ImageMso != string.Empty)
        list["imageMso"] = ribbonObject.ImageMso;
      list["getKeytip"] = "getKeytip_Callback";
      list["getLabel"] = "getLabel_Callback";
      list["getSupertip"] = "getSuperTip_Callback";
      list["getScreentip"] = "getScreenTip_Callback";
      list["getShowLabel"] = "getShowLabel_Callback";
      list["getEnabled"] = "getEnabled_Callback";
      list["getDescription"] = "getDescription_Callback";
      // getContent is the RibbonX callback through which the host asks for the dynamic menu's
      // items.
      list["getContent"] = "getContent_Callback";
    }
      
    return list;
  }

  /// <summary>
  /// Walks from the containing collection to its owner's root, so the menu must already be in a
  /// collection.
  /// </summary>
  protected override IADXRibbonComponent GetRoot() {
    IADXRibbonComponent root = AsRibbon.Collection.Owner.Root;
    return root;
  }

  /// <summary>
  /// Both collections are null, because the content comes from getContent rather than from static
  /// children.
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
