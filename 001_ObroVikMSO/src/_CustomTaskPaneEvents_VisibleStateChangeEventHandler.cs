/*
 * Delegate for a pane's visibility change, receiving the affected CustomTaskPane instance.
 */
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    [ComVisible(false)]
    public delegate void _CustomTaskPaneEvents_VisibleStateChangeEventHandler([MarshalAs(UnmanagedType.Interface), In] CustomTaskPane CustomTaskPaneInst);
}
