namespace ObroVik.MSO {
  /// <summary>
  /// Represents the edit box.
  /// </summary>
  [System.ComponentModel.ToolboxItem(false)]
  [System.ComponentModel.DesignTimeVisible(false)]
  [System.Runtime.InteropServices.ComVisible(false)]
  public class OBDELIXRibbonEditBox : OBDELIXRibbonCustomComboBox {
    private bool disposed = false;

    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.Container components = null;

    #region Constructors
    public OBDELIXRibbonEditBox(System.ComponentModel.IContainer container) {
      container.Add(this);
      this.InitializeComponent();
    }
    public OBDELIXRibbonEditBox() {
      this.InitializeComponent();
    }
    #endregion

    #region Dispose, InitializeComponent
    /// <summary>
    /// Releases the unmanaged resources used by the component and optionally releases the managed resources
    /// </summary>
    /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
    protected override void Dispose(bool disposing) {
      // Only the flag is kept here; the inherited item collection is disposed by the base class.
      if (disposing && !this.disposed) {
        this.disposed = true;
      }
      base.Dispose(disposing);
    }

    private void InitializeComponent() {
      this.components = new System.ComponentModel.Container();
    }
    #endregion

    #region Protected Methods
    /// <summary>
    /// With IdMso set, a generic "control" element is emitted so that the built-in control is
    /// referenced. Otherwise an editBox element is emitted. Its attributes come from the base class
    /// unchanged.
    /// </summary>
    protected override string GetXmlType() {
      if (this.IdMso != string.Empty)
        return "control";
      else
        return "editBox";
    }
    #endregion
  }
}
