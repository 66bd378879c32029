/*
 * Defines a ribbon label: an element with label text, tips, visibility, enabled state and
 * show-label state, but no image, action or key tip. GetAttributes reads the AsRibbon object to
 * build the XML attribute list. Built-in labels receive only idMso. Custom labels receive an id,
 * any non-empty placement attributes and six fixed callback names. The KeyTip override returns an
 * empty string and ignores assignment, and the label owns no child controls or items.
 */
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Collections;
using System.Runtime.InteropServices;

namespace ObroVik.MSO {
[ToolboxItem(false)]
[DesignTimeVisible(false)]
[ComVisible(false)]
public class OBDELIXRibbonLabelControl : OBDELIXRibbonCustomControl {
  private bool disposed = false;
  private System.ComponentModel.Container components = null;

  public OBDELIXRibbonLabelControl(IContainer container) {
    container.Add(this);
    InitializeComponent();
  }

  public OBDELIXRibbonLabelControl() {
    InitializeComponent();
  }

  /// <summary>
  /// Only the flag is set, because the label owns nothing that needs disposing.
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
  /// Hidden and fixed to empty, matching GetAttributes, which writes no getKeytip for labels.
  /// </summary>
  [Browsable(false)]
  #endregion
  public override string KeyTip {
    get { return string.Empty; }
    set {}
  }
  #endregion

  #region Internal
  protected override string GetXmlType() {
    return "labelControl";
  }

  protected override SortedList GetAttributes() {
    SortedList list = new SortedList();
    IADXRibbonComponent ribbonObject = AsRibbon;

    // Built-in labels get idMso only. Unlike the dynamic menu, even getVisible is left out for
    // them.
    if (ribbonObject.BuiltIn) {
      list["idMso"] = ribbonObject.Id;
    } else {
      // The namespace switch is read from the root; a qualified id is the ProgID, a colon, then
      // Id.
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

      // Every custom label gets these callbacks whatever its property values are, so each value is
      // fetched at run time and not written into the XML.
      list["getLabel"] = "getLabel_Callback";
      list["getSupertip"] = "getSuperTip_Callback";
      list["getScreentip"] = "getScreenTip_Callback";
      list["getVisible"] = "getVisible_Callback";
      list["getShowLabel"] = "getShowLabel_Callback";
      list["getEnabled"] = "getEnabled_Callback";
    }
      
    return list;
  }

  /// <summary>
  /// Walks from the containing collection to its owner's root.
  /// </summary>
  protected override IADXRibbonComponent GetRoot() {
    IADXRibbonComponent root = AsRibbon.Collection.Owner.Root;
    return root;
  }

  protected override OBDELIXRibbonControlCollection GetControls() {
    return null;
  }

  protected override OBDELIXRibbonControlCollection GetItems() {
    return null;
  }
  #endregion
}
}
