namespace ObroVik.MSO {
  /// <summary>
  /// Represents an item in comboBox.
  /// </summary>
  [System.Runtime.InteropServices.ComVisible(false)]
  [System.ComponentModel.ToolboxItem(false)]
  [System.ComponentModel.DesignTimeVisible(false)]
  public class OBDELIXRibbonItem : OBDELIXRibbonCustomControl {
    private bool disposed = false;

    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.Container components = null;

    #region Constructors
    public OBDELIXRibbonItem(System.ComponentModel.IContainer container) {
      container.Add(this);
      this.InitializeComponent();
    }
    public OBDELIXRibbonItem() {
      this.InitializeComponent();
    }
    #endregion

    #region Dispose, InitializeComponent
    /// <summary>
    /// Releases the unmanaged resources used by the component and optionally releases the managed resources
    /// </summary>
    /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
    protected override void Dispose(bool disposing) {
      // Only the flag is set here; everything else is released by the base class.
      if (disposing && !this.disposed) {
        this.disposed = true;
      }
      base.Dispose(disposing);
    }

    private void InitializeComponent() {
      this.components = new System.ComponentModel.Container();
    }
    #endregion

    #region Visual Studio Properties
    /// <summary>
    /// A string value representing the control's Id.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("A string value representing the control's Id.")]
    [System.ComponentModel.DefaultValue("")]
    public string Id {
      // The Id is what the getItemID callback is expected to report for this item. Like the other
      // properties, it is stored in AsRibbon.
      get { return this.AsRibbon.Id; }
      set { this.AsRibbon.Id = value; }
    }
    /// <summary>
    /// Specifies the index of an image in an Imagelist that supplies images for the control.
    /// </summary>
    [System.ComponentModel.Editor(typeof (OBDELIXImageIndexEditor), typeof (System.Drawing.Design.UITypeEditor))]
    [System.ComponentModel.TypeConverter(typeof (AdvancedImageIndexConverter))]
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("Specifies the index of an image in an Imagelist that supplies images for the control.")]
    [System.ComponentModel.DefaultValue(-1)]
    [System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)]
    public int Image {
      get { return this.AsRibbon.Image; }
      set { this.AsRibbon.Image = value; }
    }
    /// <summary>
    /// Returns or sets the button image color to be transparent when the bitmap is drawn.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("Returns or sets the button image color to be transparent when the bitmap is drawn.")]
    public System.Drawing.Color ImageTransparentColor {
      get { return this.AsRibbon.ImageTransparentColor; }
      set { this.AsRibbon.ImageTransparentColor = value; }
    }
    /// <summary>
    /// The ImageList component providing images for the control.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("The ImageList component providing images for the control.")]
    [System.ComponentModel.DefaultValue(null)]
    [System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)]
    public System.Windows.Forms.ImageList ImageList {
      get { return this.AsRibbon.ImageList; }
      set { this.AsRibbon.ImageList = value; }
    }
    /// <summary>
    /// The caption string of the control.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("The caption string of the control.")]
    [System.ComponentModel.DefaultValue("")]
    public string Caption {
      get { return this.AsRibbon.Caption; }
      set { this.AsRibbon.Caption = value; }
    }
    /// <summary>
    /// The text string shown when the user moves the mouse pointer over the control.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("The text string shown when the user moves the mouse pointer over the control.")]
    [System.ComponentModel.DefaultValue("")]
    public string SuperTip {
      get { return this.AsRibbon.SuperTip; }
      set { this.AsRibbon.SuperTip = value; }
    }
    /// <summary>
    /// The text string shown when the user moves the mouse pointer over the control.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("The text string shown when the user moves the mouse pointer over the control.")]
    [System.ComponentModel.DefaultValue("")]
    public string ScreenTip {
      get { return this.AsRibbon.ScreenTip; }
      set { this.AsRibbon.ScreenTip = value; }
    }
    #endregion

    #region Protected Methods
    protected override string GetXmlType() {
      return "item";
    }

    /// <summary>
    /// Returning null means an item writes no attributes of its own. The owning combo box instead
    /// emits getItemID, getItemLabel, getItemImage and the tip callbacks, which cover the values
    /// below. An item has no Enabled, Visible, KeyTip or insert position settings.
    /// </summary>
    protected override System.Collections.SortedList GetAttributes() {
      return null;
    }

    /// <summary>
    /// Items take their root from the control that owns their collection, so an item is expected to
    /// be placed in a collection before this is called.
    /// </summary>
    protected override OBDELIXRibbonCustomControl GetRoot() {
      return this.AsRibbon.Collection.Owner.AsRibbon.Root;
    }

    protected override OBDELIXRibbonControlCollection GetControls() {
      return null;
    }

    /// <summary>
    /// Returns null because items are leaves and hold neither child controls nor items of their
    /// own.
    /// </summary>
    protected override OBDELIXRibbonControlCollection GetItems() {
      return null;
    }
    #endregion
  }
}
