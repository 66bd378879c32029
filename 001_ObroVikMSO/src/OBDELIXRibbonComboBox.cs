namespace ObroVik.MSO {
  /// <summary>
  /// Represents a combobox.
  /// </summary>
  [System.ComponentModel.DesignTimeVisible(false)]
  [System.ComponentModel.ToolboxItem(false)]
  [System.Runtime.InteropServices.ComVisible(false)]
  public class OBDELIXRibbonComboBox : OBDELIXRibbonCustomComboBox {
    /// <summary>
    /// Only OBDELIXRibbonItem instances may be added to Items.
    /// </summary>
    private System.Type[] allowedTypes = new System.Type[] {typeof(OBDELIXRibbonItem)};
    private bool disposed = false;

    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.Container components = null;

    #region Constructors
    public OBDELIXRibbonComboBox(System.ComponentModel.IContainer container) {
      container.Add(this);
      this.InitializeComponent();
    }
    public OBDELIXRibbonComboBox() {
      this.InitializeComponent();
    }
    #endregion

    #region Dispose, InitializeComponent
    /// <summary>
    /// Releases the unmanaged resources used by the component and optionally releases the managed resources
    /// </summary>
    /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
    protected override void Dispose(bool disposing) {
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
    /// Items of the ribbon combo box.
    /// </summary>
    [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
    [System.ComponentModel.Editor(typeof (OBDELIXRibbonItemCollectionEditor), typeof (System.Drawing.Design.UITypeEditor))]
    [System.ComponentModel.TypeConverter(typeof (OBDELIXRibbonItemCollectionConverter))]
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("Items of the ribbon combo box.")]
    [System.CLSCompliant(false)]
    public OBDELIXRibbonControlCollection Items {
      // Returns the collection inherited from the base class. Content serialization makes the
      // designer write out the items themselves, not replace the collection.
      get { return this.items; }
    }
    #endregion

    #region Protected Methods
    protected override string GetXmlType() {
      if (this.IdMso != string.Empty)
        return "control";
      else
        return "comboBox";
    }

    protected override System.Collections.SortedList GetAttributes() {
      System.Collections.SortedList attributes = base.GetAttributes();
      // Item callbacks are added only for a custom combo box with a non-empty Id. A built-in one,
      // or one with an empty Id, gets none. invalidateContentOnDrop makes the host ask for the
      // items again each time the list is dropped down, so changes to Items appear without
      // reloading the ribbon.
      if (this.Id != string.Empty && this.IdMso == string.Empty) {
        attributes["getItemCount"] = "getItemCount_Callback";
        attributes["getItemID"] = "getItemID_Callback";
        attributes["getItemImage"] = "getItemImage_Callback";
        attributes["getItemLabel"] = "getItemLabel_Callback";
        attributes["getItemScreentip"] = "getItemScreenTip_Callback";
        attributes["getItemSupertip"] = "getItemSuperTip_Callback";
        attributes["invalidateContentOnDrop"] = "true";
      }
      return attributes;
    }

    protected override System.Type[] GetAllowedTypes() {
      return this.allowedTypes;
    }
    #endregion
  }
}
