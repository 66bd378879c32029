/*
 * Lets managed code subscribe to a COM task pane's dock-position and visibility events through the
 * connection point protocol. Each added handler gets its own SinkHelper, which is advised on the
 * pane's connection point and kept in a list together with the cookie it received. The connection
 * point is looked up on the first add and released once the last sink is removed, so a later add
 * looks it up again. Dispose and the finalizer unadvise every remaining sink, and every step runs
 * under a lock on the provider.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Named by _CustomTaskPaneEvents_Event: when a handler is added to a task pane that is a COM
    /// object, the runtime creates this provider over the pane and calls it. Each handler gets its
    /// own sink, advised on the pane's _CustomTaskPaneEvents connection point; removing the handler
    /// unadvises that sink. A pane that is a .NET object raises its events itself and never gets here.
    /// </summary>
    internal sealed class _CustomTaskPaneEvents_EventProvider : _CustomTaskPaneEvents_Event, IDisposable
    {
        /// <summary>
        /// The cast happens in the constructor, so an object that is not a connection point
        /// container fails at construction, not at the first subscription.
        /// </summary>
        private UCOMIConnectionPointContainer container;
        /// <summary>
        /// Null until the first handler is added, and again after the last one is removed or after
        /// Dispose.
        /// </summary>
        private UCOMIConnectionPoint connectionPoint = null;
        /// <summary>
        /// Holds every advised sink in the order the handlers were added.
        /// </summary>
        private ArrayList sinks = new ArrayList();

        public _CustomTaskPaneEvents_EventProvider(object pointContainer)
        {
            this.container = (UCOMIConnectionPointContainer)pointContainer;
        }

        public event _CustomTaskPaneEvents_DockPositionStateChangeEventHandler DockPositionStateChange
        {
            // The other handler is left null, so this sink forwards only the dock event and
            // ignores visibility calls.
            add { Advise(new SinkHelper(value, null)); }
            remove { Unadvise(value); }
        }

        public event _CustomTaskPaneEvents_VisibleStateChangeEventHandler VisibleStateChange
        {
            add { Advise(new SinkHelper(null, value)); }
            remove { Unadvise(value); }
        }

        private void Advise(SinkHelper sink)
        {
            lock (this)
            {
                if (this.connectionPoint == null)
                {
                    Guid iid = typeof(_CustomTaskPaneEvents).GUID;
                    // Asks the container for the point that serves the _CustomTaskPaneEvents
                    // interface.
                    this.container.FindConnectionPoint(ref iid, out this.connectionPoint);
                }
                // If Advise throws, the sink is never added, so the list holds only sinks that
                // have a cookie.
                this.connectionPoint.Advise(sink, out sink.Cookie);
                this.sinks.Add(sink);
            }
        }

        private void Unadvise(Delegate handler)
        {
            lock (this)
            {
                for (int i = 0; i < this.sinks.Count; i++)
                {
                    SinkHelper sink = (SinkHelper)this.sinks[i];
                    // Only the first match is removed; a handler added twice has two sinks, and
                    // removing it once leaves the second one advised.
                    if (handler.Equals(sink.DockHandler) || handler.Equals(sink.VisibleHandler))
                    {
                        this.sinks.RemoveAt(i);
                        this.connectionPoint.Unadvise(sink.Cookie);
                        break;
                    }
                }
                // A handler that was never added leaves the list unchanged, so the point stays
                // held unless the list is already empty.
                if (this.sinks.Count == 0 && this.connectionPoint != null)
                {
                    Globals.ReleaseComObject(this.connectionPoint);
                    this.connectionPoint = null;
                }
            }
        }

        public void Dispose()
        {
            lock (this)
            {
                if (this.connectionPoint != null)
                {
                    foreach (SinkHelper sink in this.sinks)
                    {
                        // Failures are ignored so the remaining sinks are still unadvised and the
                        // point is still released.
                        try { this.connectionPoint.Unadvise(sink.Cookie); }
                        catch { }
                    }
                    Globals.ReleaseComObject(this.connectionPoint);
                    this.connectionPoint = null;
                }
                this.sinks.Clear();
            }
            GC.SuppressFinalize(this);
        }

        ~_CustomTaskPaneEvents_EventProvider()
        {
            Dispose();
        }

        /// <summary>
        /// Forwards the pane's calls to the one handler it was made for.
        /// </summary>
        [ClassInterface(ClassInterfaceType.None)]
        private sealed class SinkHelper : _CustomTaskPaneEvents
        {
            /// <summary>
            /// Set by the connection point's Advise and passed back to Unadvise to identify this
            /// sink.
            /// </summary>
            internal int Cookie = 0;
            internal _CustomTaskPaneEvents_DockPositionStateChangeEventHandler DockHandler;
            internal _CustomTaskPaneEvents_VisibleStateChangeEventHandler VisibleHandler;

            internal SinkHelper(_CustomTaskPaneEvents_DockPositionStateChangeEventHandler dockHandler,
                _CustomTaskPaneEvents_VisibleStateChangeEventHandler visibleHandler)
            {
                this.DockHandler = dockHandler;
                this.VisibleHandler = visibleHandler;
            }

            void _CustomTaskPaneEvents.DockPositionStateChange(CustomTaskPane CustomTaskPaneInst)
            {
                if (this.DockHandler != null)
                    this.DockHandler(CustomTaskPaneInst);
            }

            void _CustomTaskPaneEvents.VisibleStateChange(CustomTaskPane CustomTaskPaneInst)
            {
                if (this.VisibleHandler != null)
                    this.VisibleHandler(CustomTaskPaneInst);
            }
        }
    }
}
