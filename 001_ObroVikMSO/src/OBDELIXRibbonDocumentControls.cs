using System.ComponentModel;
using System.ComponentModel.Design;
using System.Runtime.InteropServices;

namespace ObroVik.MSO {
/// <summary>
/// Same as the shared container, but written as the documentControls element. The child collection
/// and hidden properties come from the base.
/// </summary>
[ToolboxItem(false)]
[ComVisible(false)]
[DesignTimeVisible(false)]
public class OBDELIXRibbonDocumentControls : OBDELIXRibbonSharedControls {
  /// <summary>
  /// The base parameterless constructor has already created the child collection before the
  /// container registration here.
  /// </summary>
  public OBDELIXRibbonDocumentControls(IContainer container) {
    container.Add(this);
    InitializeComponent();
  }

  public OBDELIXRibbonDocumentControls() {
    InitializeComponent();
  }

  #region Component Designer generated code
  /// <summary> 
  /// Required method for Designer support - do not modify 
  /// the contents of this method with the code editor.
  /// </summary>
  private void InitializeComponent() {
  }
  #endregion

  #region Internal
  protected override string GetXmlType() {
    return "documentControls";
  }
  #endregion
}
}
