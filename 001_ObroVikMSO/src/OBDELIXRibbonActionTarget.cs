using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Defines how to apply the action specified in the onAction attribute to the specified control.
    /// </summary>
    [ComVisible(false)]
    public enum OBDELIXRibbonActionTarget
    {
        /// <summary>
        /// Applies the action to a button.
        /// </summary>
        Button,
        /// <summary>
        /// Applies the action to a repurposed button.
        /// </summary>
        ButtonRepurposed,
        /// <summary>
        /// Applies the action to a check box (OBDELIXRibbonCheckBox).
        /// </summary>
        CheckBox,
        /// <summary>
        /// 	Applies the action to a drop-down (OBDELIXRibbonDropDown).
        /// </summary>
        DropDown,
        /// <summary>
        /// Applies the action to a gallery (OBDELIXRibbonGallery).
        /// </summary>
        Gallery,
        /// <summary>
        /// Applies the action to a toggle button (OBDELIXRibbonToggleButton).
        /// </summary>
        ToggleButton,
        /// <summary>
        /// Applies the action to a repurposed toggle button.
        /// </summary>
        ToggleButtonRepurposed
    }
}
