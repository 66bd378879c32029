/*
 * Defines the quick access toolbar element, which is written as "qat" and is its own root. Its
 * only content is an owned control collection, created in InitializeComponent and disposed along
 * with the element. Each inherited appearance and placement property is overridden to a fixed
 * value, hidden from the property grid and given an empty setter. BuiltIn is fixed to true and
 * GetAttributes returns an empty list, so the element carries no id or callbacks. Unlike the other
 * elements, GetRoot returns the element itself instead of walking up through an owning collection,
 * and the class is sealed and visible on the design surface.
 */
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Collections;
using System.Drawing;
using System.Drawing.Design;
using System.Runtime.InteropServices;

namespace ObroVik.MSO {
[ToolboxItem(false)]
[DesignTimeVisible(true)]
[ToolboxBitmap(typeof(OBDELIXRibbonQAT), "RibbonQAT.bmp")]
[ComVisible(false)]
public sealed class OBDELIXRibbonQAT : OBDELIXRibbonCustomControl {
  private bool disposed = false;
  private System.ComponentModel.Container components = null;
  /// <summary>
  /// Created in InitializeComponent with the toolbar as owner; unlike the advanced element, this
  /// collection is not marked protected.
  /// </summary>
  private OBDELIXRibbonControlCollection controls = null;

  public OBDELIXRibbonQAT(IContainer container) {
    container.Add(this);
    InitializeComponent();
  }

  public OBDELIXRibbonQAT() {
    InitializeComponent();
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

  /// <summary>
  /// The collection is disposed once, on the first explicit Dispose; later calls and calls with
  /// disposing false only reach the base.
  /// </summary>
  protected override void Dispose(bool disposing) {
    if (disposing && !disposed) {
      disposed = true;
      controls.Dispose();
    }
    base.Dispose(disposing);
  }

  #region Public properties
  /// <summary>
  /// Content serialization makes the designer persist the items of this read-only collection.
  /// </summary>
  [TypeConverter(typeof(OBDELIXRibbonControlCollectionConverter))]
  [Editor(typeof(OBDELIXRibbonQATControlCollectionEditor), typeof(UITypeEditor))]
  #region For Designer
  [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
  [Description("Controls of the ribbon qat.")]
  #endregion
  [Browsable(true)]
  public OBDELIXRibbonControlCollection Controls {
    get { return controls; }
  }
  #endregion

  #region Internal
  protected override OBDELIXRibbonControlCollection GetControls() {
    return controls;
  }

  /// <summary>
  /// The toolbar exposes controls only; there is no separate item collection.
  /// </summary>
  protected override OBDELIXRibbonControlCollection GetItems() {
    return null;
  }
  #endregion

  #region Hidden properties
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
  [Browsable(false)]
  #endregion
  public override bool Enabled {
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
  public override bool ShowLabel {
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
  public override bool Visible {
    get { return true; }
    set {}
  }

  #region For Designer
  [Browsable(false)]
  #endregion
  public override bool BuiltIn {
    get { return true; }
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
  #endregion

  #region Internal
  protected override string GetXmlType() {
    return "qat";
  }

  /// <summary>
  /// An empty list, so the qat element is written without attributes.
  /// </summary>
  protected override SortedList GetAttributes() {
    return new SortedList();
  }

  /// <summary>
  /// The toolbar is its own root and never reads Collection, so this works even without an owning
  /// collection.
  /// </summary>
  protected override IADXRibbonComponent GetRoot() {
    return this;
  }
  #endregion
}
}
