/*
 * Exposes the custom task pane's COM event source as .NET events. ComEventInterface routes handler
 * subscriptions through _CustomTaskPaneEvents_EventProvider.
 */
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    [ComEventInterface(typeof(_CustomTaskPaneEvents), typeof(_CustomTaskPaneEvents_EventProvider))]
    [ComVisible(false)]
    public interface _CustomTaskPaneEvents_Event
    {
        event ObroVik.MSO._CustomTaskPaneEvents_DockPositionStateChangeEventHandler DockPositionStateChange;
        event ObroVik.MSO._CustomTaskPaneEvents_VisibleStateChangeEventHandler VisibleStateChange;
    }
}
