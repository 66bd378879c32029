/*
 * Defines a container element, written as "sharedControls", whose only content is an owned
 * collection of child controls. All inherited appearance and placement properties are overridden
 * to fixed values, hidden from the property grid and given empty setters. BuiltIn is fixed to
 * false and GetAttributes returns an empty list. The root is found through the owner of the
 * containing collection. OBDELIXRibbonDocumentControls reuses all of this and changes only the
 * element name by overriding GetXmlType.
 */
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Runtime.InteropServices;
using System.Drawing.Design;

namespace ObroVik.MSO {
[ToolboxItem(false)]
[ComVisible(false)]
[DesignTimeVisible(false)]
public class OBDELIXRibbonSharedControls : OBDELIXRibbonCustomControl {
  /// <summary>
  /// Makes disposal of the collection happen once; a repeated Dispose(true) skips it.
  /// </summary>
  private bool disposed = false;
  private System.ComponentModel.Container components = null;
  /// <summary>
  /// Created in InitializeComponent with this element as owner, so both constructors, and
  /// subclasses that call them, get a collection.
  /// </summary>
  private OBDELIXRibbonControlCollection controls = null;

  public OBDELIXRibbonSharedControls(IContainer container) {
    container.Add(this);
    InitializeComponent();
  }

  public OBDELIXRibbonSharedControls() {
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
  }
  #endregion

  #region Public properties
  /// <summary>
  /// Content serialization makes the designer write out the collection's items, because the
  /// property has no setter.
  /// </summary>
  [TypeConverter(typeof(OBDELIXRibbonControlCollectionConverter))]
  [Editor(typeof(OBDELIXRibbonSharedControlsCollectionEditor), typeof(UITypeEditor))]
  #region For Designer
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
  [Description("Items of the ribbon shared controls.")]
  #endregion
  [Browsable(true)]
  public OBDELIXRibbonControlCollection Controls {
    get { return controls; }
  }
  #endregion

  #region Hidden properties
  #region For Designer
  [Browsable(false)]
  #endregion
  public override bool BuiltIn {
    // Always reports a custom element, and assigned values are dropped.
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
  #endregion

  #region Internal
  /// <summary>
  /// The document-controls subclass overrides only this, keeping the collection, attributes and
  /// root handling defined here.
  /// </summary>
  protected override string GetXmlType() {
    return "sharedControls";
  }

  /// <summary>
  /// Empty, so the element is written with no id or callback attributes.
  /// </summary>
  protected override System.Collections.SortedList GetAttributes() {
    return new System.Collections.SortedList();
  }

  /// <summary>
  /// Walks from the containing collection to its owner's root, so the element must be in a
  /// collection first.
  /// </summary>
  protected override IADXRibbonComponent GetRoot() {
    IADXRibbonComponent root = AsRibbon.Collection.Owner.Root;
    return root;
  }

  protected override OBDELIXRibbonControlCollection GetControls() {
    return controls;
  }

  /// <summary>
  /// Only child controls are exposed; there is no item collection.
  /// </summary>
  protected override OBDELIXRibbonControlCollection GetItems() {
    return null;
  }
  #endregion
}
}
