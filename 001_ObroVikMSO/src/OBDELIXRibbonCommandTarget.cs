using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// The kind of built-in control a ribbon command repurposes; it selects the onAction callback.
    /// </summary>
    [ComVisible(false)]
    public enum OBDELIXRibbonCommandTarget
    {
        Button,
        CheckBox,
        ToggleButton
    }
}
