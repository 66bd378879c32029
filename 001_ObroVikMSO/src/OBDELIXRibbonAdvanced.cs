/*
 * Defines a ribbon element that is written to XML as "advanced" and whose only content is an owned
 * collection of child controls. Every inherited appearance and placement property is overridden to
 * return a fixed value, hidden from the property grid and given an empty setter, so the element
 * itself cannot be configured. InitializeComponent creates the collection, marks it protected, and
 * the collection is disposed along with the element. GetAttributes returns an empty list, so the
 * element carries no id or callback attributes. The root is found through the owner of the
 * containing collection, so the element must sit in a collection before GetRoot is called.
 */
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Collections;
using System.Drawing.Design;
using System.Runtime.InteropServices;

namespace ObroVik.MSO {
[ToolboxItem(false)]
[DesignTimeVisible(false)]
[ComVisible(false)]
public class OBDELIXRibbonAdvanced : OBDELIXRibbonCustomControl {
  /// <summary>
  /// Makes disposal of the collection happen once; it is set before the collection is disposed, so
  /// a repeated Dispose(true) skips that step.
  /// </summary>
  private bool disposed = false;
  private System.ComponentModel.Container components = null;
  /// <summary>
  /// Created in InitializeComponent with this element as its owner, so it is non-null after either
  /// constructor.
  /// </summary>
  private OBDELIXRibbonControlCollection controls = null;

  public OBDELIXRibbonAdvanced(IContainer container) {
    container.Add(this);
    InitializeComponent();
  }

  public OBDELIXRibbonAdvanced() {
    InitializeComponent();
  }

  /// <summary>
  /// The child collection is released only on the first explicit Dispose; a call with disposing
  /// false goes straight to the base.
  /// </summary>
  protected override void Dispose(bool disposing) {
    if (disposing && !disposed) {
      disposed = true;
      controls.Dispose();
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
    controls = new OBDELIXRibbonControlCollection(this);
    controls.IsProtected = true;
  }
  #endregion

  #region Public properties
  #region For Designer
  /// <summary>
  /// Always reports a custom element, and the empty setter discards any assigned value, so a stored
  /// setting has no effect.
  /// </summary>
  [Browsable(false)]
  #endregion
  public override bool BuiltIn {
    get { return false; }
    set {}
  }

  #region For Designer
  [Browsable(false)]
  #endregion
  public override string InsertAfterMso {
    get { return string.Empty; }
    set {}
  }

  #region For Designer
  [Browsable(false)]
  #endregion
  public override string InsertAfterQ {
    get { return string.Empty; }
    set {}
  }

  #region For Designer
  [Browsable(false)]
  #endregion
  public override string InsertBeforeMso {
    get { return string.Empty; }
    set {}
  }
    
  #region For Designer
  [Browsable(false)]
  #endregion
  public override string InsertBeforeQ {
    get { return string.Empty; }
    set {}
  }

  #region For Designer
  [Browsable(false)]
  #endregion
  public override bool Enabled {
    get { return true; }
    set {}
  }

  #region For Designer
  [Browsable(false)]
  #endregion
  public override bool Visible {
    get { return true; }
    set {}
  }

  #region For Designer
  [Browsable(false)]
  #endregion
  public override string KeyTip {
    get { return string.Empty; }
    set {}
  }

  #region For Designer
  [Browsable(false)]
  #endregion
  public override bool ShowLabel {
    get { return true; }
    set {}
  }

  #region For Designer
  [Browsable(false)]
  #endregion
  public override string Label {
    get { return string.Empty; }
    set {}
  }

  #region For Designer
  [Browsable(false)]
  #endregion
  public override string ScreenTip {
    get { return string.Empty; }
    set {}
  }

  #region For Designer
  [Browsable(false)]
  #endregion
  public override string SuperTip {
    get { return string.Empty; }
    set {}
  }

  #region For Designer
  /// <summary>
  /// Content serialization makes the designer write out the items of the collection, because the
  /// property itself is read-only.
  /// </summary>
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
  #endregion
  [TypeConverter(typeof(OBDELIXRibbonControlCollectionConverter))]
  [Editor(typeof(OBDELIXRibbonAdvancedControlsCollectionEditor), typeof(UITypeEditor))]
  [Description("Items of the ribbon advanced control.")]
  [Browsable(true)]
  public OBDELIXRibbonControlCollection Controls {
    get { return controls; }
  }
  #endregion

  #region Internal
  protected override string GetXmlType() {
    return "advanced";
  }

  /// <summary>
  /// An empty list means the element is written with no attributes, unlike leaf controls that emit
  /// an id and callback names.
  /// </summary>
  protected override SortedList GetAttributes() {
    return new SortedList();
  }

  /// <summary>
  /// Walks from the containing collection to its owner's root; a null Collection or Owner would
  /// throw here.
  /// </summary>
  protected override IADXRibbonComponent GetRoot() {
    IADXRibbonComponent root = AsRibbon.Collection.Owner.Root;
    return root;
  }

  protected override OBDELIXRibbonControlCollection GetControls() {
    return controls;
  }

  /// <summary>
  /// Only child controls are exposed; there is no separate item collection.
  /// </summary>
  protected override OBDELIXRibbonControlCollection GetItems() {
    return null;
  }

  /// <summary>
  /// Lets the base class see whether this element's own Dispose has run.
  /// </summary>
  protected override bool GetDisposed() {
    return disposed;
  }
  #endregion
}
}
