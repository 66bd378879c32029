using System.ComponentModel;
using System.ComponentModel.Design;
using System.Runtime.InteropServices;

namespace ObroVik.MSO {
/// <summary>
/// Split button variant. All of its markup and behaviour come from the split button base.
/// </summary>
[ToolboxItem(false)]
[DesignTimeVisible(false)]
[ComVisible(false)]
public class OBDELIXRibbonSplitToggleButton : OBDELIXRibbonSplitButton {
  /// <summary>
  /// The base parameterless constructor runs first; only this overload adds the component to the
  /// container.
  /// </summary>
  public OBDELIXRibbonSplitToggleButton(IContainer container) {
    container.Add(this);
    InitializeComponent();
  }

  public OBDELIXRibbonSplitToggleButton() {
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
}
}
