/*
 * Delegate for a pane's dock-position change, receiving the affected CustomTaskPane.
 */
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    [ComVisible(false)]
    public delegate void _CustomTaskPaneEvents_DockPositionStateChangeEventHandler([In, MarshalAs(UnmanagedType.Interface)] CustomTaskPane CustomTaskPaneInst);
}
