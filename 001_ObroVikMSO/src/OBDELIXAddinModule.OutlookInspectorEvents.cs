/*
 * Connects an Outlook add-in module to COM connection-point events from explorers, from the
 * Inspectors collection, from each open inspector and from the MAPI namespace. Every sink follows
 * the same cycle: ConnectTo finds a connection point, calls Advise and keeps the cookie; each
 * event is forwarded to an optional OBDELIXOutlookAppEvents object; RemoveConnection calls
 * Unadvise and releases the COM objects; Dispose then releases anything left. When the Inspectors
 * sink sees a new inspector, it creates a per-inspector sink chosen by host version, puts it in
 * the module's inspector list and activates it at once. That sink attaches the module's inspector
 * command bars and removes itself from the shared list when the inspector closes. The namespace
 * sink adds option pages that match the folder being shown.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using Extensibility;

namespace ObroVik.MSO
{
    public partial class OBDELIXAddinModule : System.ComponentModel.Component, IDTExtensibility2, ICustomTaskPaneConsumer, IRibbonExtensibility, IFormRegionStartup, UCOMIConnectionPointContainer, UCOMIEnumConnectionPoints
    {
        public partial class OlExplorerEvents_SinkHelper : OlExplorerEvents_BaseLogic, IExplorerEvents
        {
            /// <summary>
            /// Finalizer fallback: if the sink is collected without being disposed, Dispose still
            /// runs so its COM references are released.
            /// </summary>
            ~OlExplorerEvents_SinkHelper()
            {
                Dispose();
            }
            /// <summary>
            /// Overrides the base class's abstract identifier hook with a fixed value, which
            /// differs from the one used by OlExplorerEvents_10_SinkHelper.
            /// </summary>
            protected override string GetGUID()
            {
                return "0006304F-0000-0000-C000-000000000046";
            }

            /// <summary>
            /// Activate, FolderSwitch and Close go through base-class helpers, so this sink and the
            /// _10 sink share that logic. The other events are forwarded to the events object
            /// directly.
            /// </summary>
            void IExplorerEvents.Activate()
            {
                DoExplorerActivate();
            }

            void IExplorerEvents.FolderSwitch()
            {
                DoExplorerFolderSwitch();
            }

            /// <summary>
            /// cancel is passed by reference so a handler can veto the switch.
            /// </summary>
            void IExplorerEvents.BeforeFolderSwitch(object newFolder, ref bool cancel)
            {
                if (events != null)
                    events.DoExplorerBeforeFolderSwitch(explorerObj, newFolder, ref cancel);
                // newFolder is released right after dispatch, whether or not an events object
                // exists. Handlers must not keep the reference past the call.
                Globals.ReleaseComObject(newFolder);
            }

            /// <summary>
            /// Every forwarded event checks events for null, because ConnectTo stores it only when
            /// the supplied object is an OBDELIXOutlookAppEvents.
            /// </summary>
            void IExplorerEvents.ViewSwitch()
            {
                if (events != null)
                    events.DoExplorerViewSwitch(explorerObj);
            }

            void IExplorerEvents.BeforeViewSwitch(object newView, ref bool cancel)
            {
                if (events != null)
                    events.DoExplorerBeforeViewSwitch(explorerObj, newView, ref cancel);
                // Same ownership rule as BeforeFolderSwitch: the view object is released once
                // handlers return.
                Globals.ReleaseComObject(newView);
            }

            void IExplorerEvents.Deactivate()
            {
                if (events != null)
                    events.DoExplorerDeactivate(explorerObj);
            }

            void IExplorerEvents.SelectionChange()
            {
                if (events != null)
                    events.DoExplorerSelectionChange(explorerObj);
            }

            /// <summary>
            /// Closing is handled in the base class, which is shared with the _10 sink.
            /// </summary>
            void IExplorerEvents.Close()
            {
                DoExplorerClose();
            }
        }

        /// <summary>
        /// ClassInterfaceType.None stops COM from generating a class interface, so COM callers see
        /// only the interfaces this class implements.
        /// </summary>
        [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
        public class OlExplorerEvents_10_SinkHelper : OlExplorerEvents_BaseLogic, IExplorerEvents_10
        {
            /// <summary>
            /// The module reference goes to the base class, which uses it for dispatch and shared
            /// state.
            /// </summary>
            public OlExplorerEvents_10_SinkHelper(OBDELIXAddinModule module) : base(module) { }

            /// <summary>
            /// Finalizer fallback that runs Dispose if the sink was never disposed.
            /// </summary>
            ~OlExplorerEvents_10_SinkHelper()
            {
                Dispose();
            }
            
            /// <summary>
            /// A different fixed identifier from the plain explorer sink's, which is what separates
            /// the two sinks when the base class connects.
            /// </summary>
            protected override string GetGUID()
            {
                return "0006300F-0000-0000-C000-000000000046";
            }
            
            /// <summary>
            /// Each int-returning member of this interface reports 0 once the event has been
            /// handled. The logic matches the void-returning sink.
            /// </summary>
            int IExplorerEvents_10.Activate()
            {
                DoExplorerActivate();
                return 0;
            }

            int IExplorerEvents_10.FolderSwitch()
            {
                DoExplorerFolderSwitch();
                return 0;
            }

            /// <summary>
            /// Same veto and release pattern as the plain sink: the handler may set cancel, and
            /// newFolder is released afterwards.
            /// </summary>
            int IExplorerEvents_10.BeforeFolderSwitch(object newFolder, ref bool cancel)
            {
                if (events != null)
                    events.DoExplorerBeforeFolderSwitch(explorerObj, newFolder, ref cancel);
                Globals.ReleaseComObject(newFolder);
                return 0;
            }

            int IExplorerEvents_10.ViewSwitch()
            {
                if (events != null)
                    events.DoExplorerViewSwitch(explorerObj);
                return 0;
            }

            int IExplorerEvents_10.BeforeViewSwitch(object newView, ref bool cancel)
            {
                if (events != null)
                    events.DoExplorerBeforeViewSwitch(explorerObj, newView, ref cancel);
                Globals.ReleaseComObject(newView);
                return 0;
            }

            int IExplorerEvents_10.Deactivate()
            {
                if (events != null)
                    events.DoExplorerDeactivate(explorerObj);
                return 0;
            }

            int IExplorerEvents_10.SelectionChange()
            {
                if (events != null)
                    events.DoExplorerSelectionChange(explorerObj);
                return 0;
            }

            int IExplorerEvents_10.Close()
            {
                DoExplorerClose();
                return 0;
            }

            /// <summary>
            /// The window-state events (maximize, minimize, move, size) pass only the cancel flag.
            /// Unlike the folder and view events, they do not pass the explorer object.
            /// </summary>
            int IExplorerEvents_10.BeforeMaximize(ref bool cancel)
            {
                if (events != null)
                    events.DoExplorerBeforeMaximize(ref cancel);
                return 0;
            }

            int IExplorerEvents_10.BeforeMinimize(ref bool cancel)
            {
                if (events != null)
                    events.DoExplorerBeforeMinimize(ref cancel);
                return 0;
            }

            int IExplorerEvents_10.BeforeMove(ref bool cancel)
            {
                if (events != null)
                    events.DoExplorerBeforeMove(ref cancel);
                return 0;
            }

            int IExplorerEvents_10.BeforeSize(ref bool cancel)
            {
                if (events != null)
                    events.DoExplorerBeforeSize(ref cancel);
                return 0;
            }

            /// <summary>
            /// The clipboard events return void on this interface, unlike the other members, so no
            /// result value is produced here.
            /// </summary>
            void IExplorerEvents_10.BeforeItemCopy(ref bool cancel)
            {
                if (events != null)
                    events.DoExplorerBeforeItemCopy(ref cancel);
            }

            void IExplorerEvents_10.BeforeItemCut(ref bool cancel)
            {
                if (events != null)
                    events.DoExplorerBeforeItemCut(ref cancel);
            }

            /// <summary>
            /// Unlike BeforeFolderSwitch, neither clipboardContent nor folder is released here.
            /// Both are handed to the events object as they are.
            /// </summary>
            void IExplorerEvents_10.BeforeItemPaste(object clipboardContent, object folder, ref bool cancel)
            {
                if (events != null)
                    events.DoExplorerBeforeItemPaste(clipboardContent, folder, ref cancel);
            }
        }
        /// <summary>
        /// Listens on the host application's Inspectors collection and creates one per-inspector
        /// sink for each item window it decides to track.
        /// </summary>
        [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
        public class OlInspectorsEvents_SinkHelper : IInspectorsEvents, IDisposable
        {
            /// <summary>
            /// m_Cookie is 0 while no Advise is active. ConnectTo refuses to run again while it is
            /// nonzero, which prevents registering twice.
            /// </summary>
            private UCOMIConnectionPoint m_oConnectionPoint = null;
            private int m_Cookie = 0;
            /// <summary>
            /// Owner whose inspector list, command bars and host version this sink reads and
            /// changes.
            /// </summary>
            private OBDELIXAddinModule module;

            public OlInspectorsEvents_SinkHelper(OBDELIXAddinModule module) : base()
            {
                this.module = module;
            }

            /// <summary>
            /// Finalizer fallback; Dispose also suppresses later finalization.
            /// </summary>
            ~OlInspectorsEvents_SinkHelper()
            {
                Dispose();
            }

            /// <summary>
            /// disposed makes the release block in Dispose run at most once, even if Dispose is
            /// called repeatedly.
            /// </summary>
            private bool disposed = false;
            private object inspectorsObj = null;
            /// <summary>
            /// Optional receiver for forwarded events. It stays null unless ConnectTo receives an
            /// OBDELIXOutlookAppEvents instance.
            /// </summary>
            private OBDELIXOutlookAppEvents events = null;
            
            /// <summary>
            /// Dispose only releases references and does not call Unadvise. RemoveConnection is
            /// what disconnects, and once it has run both fields are null, so nothing is released
            /// twice.
            /// </summary>
            public void Dispose()
            {
                if (!this.disposed) {
                    this.disposed = true;
                    
                    if (inspectorsObj != null)
                        Globals.ReleaseComObject(inspectorsObj);
                    if (m_oConnectionPoint != null)
                        Globals.ReleaseComObject(m_oConnectionPoint);
                }
                GC.SuppressFinalize(this);
            }

            /// <summary>
            /// Returns true only when Advise produced a positive cookie. Any exception, including
            /// the cast to a connection-point container failing, is swallowed and reported as
            /// false.
            /// </summary>
            internal bool ConnectTo(object app, object events)
            {
                if (m_Cookie != 0)
                    return false;

                // Any other type of events object is ignored, and the previous value (null at
                // first) is kept.
                if (events is OBDELIXOutlookAppEvents)
                    this.events = events as OBDELIXOutlookAppEvents;
                    
                lock (this)
                {
                    Guid riid;
                    UCOMIConnectionPointContainer oConnectionPointContainer;

                    try
                    {
                        // Late-bound read of the application's Inspectors property. The returned
                        // collection is kept until RemoveConnection or Dispose releases it.
                        inspectorsObj = app.GetType().InvokeMember(
                            "Inspectors",
                            BindingFlags.Public | BindingFlags.Instance | BindingFlags.GetProperty,
                            null,
                            app,
                            null
                            );

                        if (inspectorsObj != null)
                        {
                            riid = new Guid("00063079-0000-0000-C000-000000000046");
                            // This cast throws if the collection does not support connection
                            // points. The catch below turns that into a false result.
                            oConnectionPointContainer = (UCOMIConnectionPointContainer)inspectorsObj;
                            oConnectionPointContainer.FindConnectionPoint(ref riid, out m_oConnectionPoint);

                            if (m_oConnectionPoint != null)
                                m_oConnectionPoint.Advise(this, out m_Cookie);
                            oConnectionPointContainer = null;
                        }
                        return (m_Cookie > 0);
                    }
                    catch
                    {
                        return false;
                    }
                }
            }

            /// <summary>
            /// Before disconnecting itself, this method disconnects and disposes every
            /// per-inspector sink in the module's list. Any exception stops that work silently. The
            /// finally block still resets the fields and empties the list, so afterwards no
            /// inspector is tracked.
            /// </summary>
            internal void RemoveConnection()
            {
                lock (this)
                {
                    try
                    {
                        if (m_Cookie != 0 && m_oConnectionPoint != null)
                        {
                            // GetInspectorList() is called again on each pass, so the loop always
                            // reads the current list object.
                            for (int i = 0; i < module.GetInspectorList().Count; i++)
                            {
                                OlInspectorEvents_BaseLogic inspector = module.GetInspectorList()[i] as OlInspectorEvents_BaseLogic;
                                inspector.RemoveConnection();
                                inspector.Dispose();
                            }
                            // Unadvise is called only after the child sinks are gone, so no
                            // inspector events arrive for sinks that are already disposed.
                            m_oConnectionPoint.Unadvise(m_Cookie);
                            Globals.ReleaseComObject(m_oConnectionPoint);
                            Globals.ReleaseComObject(inspectorsObj);
                        }
                    }
                    catch
                    {
                    }
                    finally
                    {
                        m_Cookie = 0;
                        inspectorsObj = null;
                        m_oConnectionPoint = null;
                        module.GetInspectorList().Clear();
                    }
                }
            }

            /// <summary>
            /// Decides whether to track a new inspector window. The doNotReleaseInspector flag
            /// records who owns the inspector: once a sink has connected, that sink keeps the
            /// reference. In every other case, including early returns, the finally block reports
            /// the inspector with an empty folder name and releases it.
            /// </summary>
            internal void DoNewInspector(object sender, object inspector)
            {
                bool doNotReleaseInspector = false;
                if (inspector == null)
                    return;
                try
                {
                    // Class stays -1 if CurrentItem or its Class property cannot be read. For
                    // example, if CurrentItem throws, the method returns at the check below and
                    // the finally block reports the inspector with an empty folder name.
                    int Class = -1;
                    object oItem = null;
                    try
                    {
                        oItem = inspector.GetType().InvokeMember("CurrentItem", BindingFlags.GetProperty, null, inspector, null);
                        Class = Convert.ToInt32(oItem.GetType().InvokeMember("Class", BindingFlags.GetProperty, null, oItem, null));
                    }
                    catch { }
                    finally
                    {
                        // The item is needed only to read its class, so it is released right away
                        // in every case.
                        if (oItem != null)
                            Globals.ReleaseComObject(oItem);
                    }
                    if (Class == -1)
                        return;
                    // Mask of every item type the add-in handles. module.CheckOlInspectorItemTypes
                    // decides whether Class falls inside it, and a false result ends handling.
                    OBDELIXOlInspectorItemTypes olInspectorItemTypes = OBDELIXOlInspectorItemTypes.olRecipient |
                                                                   OBDELIXOlInspectorItemTypes.olAppointment |
                                                                   OBDELIXOlInspectorItemTypes.olMeetingRequest |
                                                                   OBDELIXOlInspectorItemTypes.olMeetingCancellation |
                                                                   OBDELIXOlInspectorItemTypes.olMeetingResponseNegative |
                                                                   OBDELIXOlInspectorItemTypes.olMeetingResponsePositive |
                                                                   OBDELIXOlInspectorItemTypes.olMeetingResponseTentative |
                                                                   OBDELIXOlInspectorItemTypes.olContact |
                                                                   OBDELIXOlInspectorItemTypes.olJournal |
                                                                   OBDELIXOlInspectorItemTypes.olMail |
                                                                   OBDELIXOlInspectorItemTypes.olPost |
                                                                   OBDELIXOlInspectorItemTypes.olTask |
                                                                   OBDELIXOlInspectorItemTypes.olTaskRequest |
                                                                   OBDELIXOlInspectorItemTypes.olTaskRequestUpdate |
                                                                   OBDELIXOlInspectorItemTypes.olTaskRequestAccept |
                                                                   OBDELIXOlInspectorItemTypes.olTaskRequestDecline |
                                                                   OBDELIXOlInspectorItemTypes.olDistributionList |
                                                                   OBDELIXOlInspectorItemTypes.olReport;
                    if (!module.CheckOlInspectorItemTypes(olInspectorItemTypes, Class))
                        return;
                    // An inspector whose CommandBars cannot be read, or is null, is not tracked.
                    // The object is released immediately because only its presence matters here.
                    object oShell = null;
                    try {
                        oShell = (inspector as IOlInspector).CommandBars;
                    } catch { }
                    if (oShell == null)
                        return;

                    Globals.ReleaseComObject(oShell);

                    OlInspectorEvents_BaseLogic sinkInspectorHelper;
                    // A per-inspector sink is chosen from the host version string. When
                    // IndexOfOBDELIXString returns 0 for one of these prefixes, the _10 sink is
                    // used; otherwise the plain sink.
                    if  (Globals.IndexOfOBDELIXString(module.HostVersion, "12.") == 0 || Globals.IndexOfOBDELIXString(module.HostVersion, "11.") == 0 || Globals.IndexOfOBDELIXString(module.HostVersion, "10.") == 0) // Outlook 2007/2003/2002
                        sinkInspectorHelper = new OlInspectorEvents_10_SinkHelper(module, Class);
                    else
                        sinkInspectorHelper = new OlInspectorEvents_SinkHelper(module, Class);
                    // If connecting fails, the new sink is dropped. It never enters the list, and
                    // the inspector is released in finally.
                    if (!sinkInspectorHelper.ConnectTo(inspector, events))
                        return;
                    
                    // The flag is set before the sink joins the list. From here on the sink owns
                    // the inspector reference, and finally must not release it.
                    doNotReleaseInspector = true;
                    module.GetInspectorList().Add(sinkInspectorHelper);

                    // One argument array is reused for every reflected NewInspector call below.
                    object[] Parameters = new object[] {inspector};
                    OBDELIXCommandBar cmdBar;
                    OBDELIXCommandBarAdvancedControl advControl;

                    // Only bars that are OBDELIXOlInspectorCommandBar are scanned. Each advanced
                    // control with an adapter gets its non-public instance method NewInspector
                    // called by reflection, with the inspector as the argument.
                    for (int k = 0; k < module.CommandBarsCount; k++)
                    {
                        if (module.CommandBars(k) as OBDELIXOlInspectorCommandBar != null)
                        {
                            cmdBar = module.CommandBars(k);
                            for (int i = 0; i < cmdBar.Controls.Count; i++)
                            {
                                if (cmdBar.Controls[i] as OBDELIXCommandBarAdvancedControl != null)
                                {
                                    advControl = cmdBar.Controls[i] as OBDELIXCommandBarAdvancedControl;
                                    if (advControl.ControlAdapter != null)
                                        advControl.ControlAdapter.GetType().InvokeMember(
                                            "NewInspector",
                                            BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.InvokeMethod,
                                            null,
                                            advControl.ControlAdapter,
                                            Parameters);
                                }
                            }
                        }
                    }
                    // The folder name passed here was captured by the sink during ConnectTo, from
                    // the active explorer's current folder.
                    if (events != null)
                        events.DoNewInspector(inspector, sinkInspectorHelper.FolderName);
                    // Activation runs straight away, so command bars are attached without waiting
                    // for the inspector's own Activate event.
                    sinkInspectorHelper.DoInspectorActivate();
                    // Called last, after the sink is registered and activated, with the item class
                    // read above.
                    module.LoadInspCommandBars(Class);
                }
                finally
                {
                    // Runs for every path that did not hand the inspector to a sink: events still
                    // hear about it with an empty folder name before the reference is released.
                    if (!doNotReleaseInspector)
                    {
                        if (events != null)
                            events.DoNewInspector(inspector, "");
                        
                        Globals.ReleaseComObject(inspector);
                    };
                }
            }

            #region IInspectorsEvents Members
            /// <summary>
            /// The COM event simply passes the new inspector on to DoNewInspector, with this object
            /// as the sender.
            /// </summary>
            void IInspectorsEvents.NewInspector(object inspector)
            {
                DoNewInspector(this, inspector);
            }
            #endregion
        }
        /// <summary>
        /// Shared logic for one inspector window. It handles connecting to the inspector's events,
        /// attaching the inspector command bars on activation, and cleaning up on close.
        /// </summary>
        [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
        public abstract class OlInspectorEvents_BaseLogic : IDisposable
        {
            /// <summary>
            /// m_Cookie is 0 while not advised; ConnectTo returns false at once if it is already
            /// set.
            /// </summary>
            private UCOMIConnectionPoint m_oConnectionPoint = null;
            private int m_Cookie = 0;
            protected OBDELIXAddinModule module;
            /// <summary>
            /// Command bars this sink installed or reconnected during activation. Close walks this
            /// list to release control interfaces.
            /// </summary>
            private IList installedCommandBars;
            /// <summary>
            /// Full name of the active explorer's current folder, captured once in ConnectTo and
            /// used for visibility checks and event arguments.
            /// </summary>
            private string folderName;
            /// <summary>
            /// Supplies the identifier that ConnectTo passes to FindConnectionPoint. Each subclass
            /// returns its own value.
            /// </summary>
            protected abstract string GetGUID();

            public OlInspectorEvents_BaseLogic(OBDELIXAddinModule module, int itemClass) : base()
            {
                this.module = module;
                installedCommandBars = new ArrayList();
                // itemClass is the Class value read from the item when the inspector opened. It
                // drives command-bar visibility, control scanning and saving the bars.
                this.itemClass = itemClass;
            }

            private bool disposed = false;
            protected OBDELIXOutlookAppEvents events = null;
            protected IOlInspector inspectorObj = null;
            protected int itemClass = 0;

            /// <summary>
            /// Clears the cookie and the installed-bar list and releases what is still held,
            /// without calling Unadvise. After RemoveConnection, inspectorObj and the connection
            /// point are already null, so nothing is released twice.
            /// </summary>
            public void Dispose()
            {
                if (!this.disposed)
                {
                    this.disposed = true;
                    
                    m_Cookie = 0;
                    installedCommandBars.Clear();

                    if (inspectorObj != null)
                        Globals.ReleaseComObject(inspectorObj);
                    if (m_oConnectionPoint != null)
                        Globals.ReleaseComObject(m_oConnectionPoint);
                }
                GC.SuppressFinalize(this);
            }

            /// <summary>
            /// Null if ConnectTo never reached the folder lookup or found no active explorer.
            /// </summary>
            internal string FolderName{
                get {
                    return this.folderName;
                }
            }
            /// <summary>
            /// Connects to a single inspector. The result is true only when Advise returns a
            /// positive cookie; an inspector that is not an IOlInspector leaves the cookie at 0 and
            /// gives false.
            /// </summary>
            internal bool ConnectTo(object inspector, object events)
            {
                if (m_Cookie != 0)
                    return false;

                if (events is OBDELIXOutlookAppEvents)
                    this.events = events as OBDELIXOutlookAppEvents;

                lock (this)
                {
                    Guid riid;
                    UCOMIConnectionPointContainer oConnectionPointContainer;
                    object oExplorer;

                    try
                    {
                        inspectorObj = inspector as IOlInspector;
                        if (inspectorObj != null)
                        {
                            // The identifier comes from the subclass, so this one method serves
                            // both sink variants.
                            riid = new Guid(GetGUID());
                            oConnectionPointContainer = (UCOMIConnectionPointContainer)inspector;
                            oConnectionPointContainer.FindConnectionPoint(ref riid, out m_oConnectionPoint);
                            if (m_oConnectionPoint != null)
                            {
                                // After advising, the folder name is read through the host
                                // application's ActiveExplorer, not from the inspector itself.
                                m_oConnectionPoint.Advise(this, out m_Cookie);
                                oExplorer = null;
                                try {
                                    oExplorer = module.HostApplication.GetType().InvokeMember(
                                    "ActiveExplorer",
                                    BindingFlags.Public | BindingFlags.Instance | BindingFlags.GetProperty,
                                    null,
                                    module.HostApplication,
                                    null
                                    );
                                    // GetFullFolderName is called with true here, while the
                                    // namespace sink calls it with false for option pages.
                                    if (oExplorer != null)
                                        this.folderName = module.GetFullFolderName(
                                            oExplorer.GetType().InvokeMember("CurrentFolder",
                                                BindingFlags.Public | BindingFlags.Instance | BindingFlags.GetProperty,
                                                null,
                                                oExplorer,
                                                null), true);
                                }
                                finally
                                {
                                    // The explorer is released in finally even when the folder
                                    // lookup throws. The outer catch then turns the exception into
                                    // a false result.
                                    if (oExplorer != null)
                                        Globals.ReleaseComObject(oExplorer);
                                }
                            }
                            oConnectionPointContainer = null;
                        }
                        return (m_Cookie > 0);
                    }
                    catch
                    {
                        return false;
                    }
                }
            }

            /// <summary>
            /// Unadvises and releases under the lock. The finally block resets the cookie and the
            /// references even if Unadvise throws, so a later Dispose has nothing left to release.
            /// </summary>
            internal void RemoveConnection()
            {
                lock (this)
                {
                    try
                    {
                        if (m_Cookie != 0 && m_oConnectionPoint != null)
                        {
                            m_oConnectionPoint.Unadvise(m_Cookie);
                            Globals.ReleaseComObject(m_oConnectionPoint);
                            Globals.ReleaseComObject(inspectorObj);
                        }
                    }
                    catch
                    {
                    }
                    finally
                    {
                        m_Cookie = 0;
                        inspectorObj = null;
                        m_oConnectionPoint = null;
                    }
                }
            }

            /// <summary>
            /// Attaches the matching inspector command bars and notifies listeners.
            /// module.CommandBarsObj holds this inspector's CommandBars only while the method runs
            /// and is set back to null at the end.
            /// </summary>
            internal void DoInspectorActivate()
            {
                try {
                    module.CommandBarsObj = inspectorObj.CommandBars;
                } catch { }
                // The events object gets the chance to add its own bars before the module's bars
                // are processed.
                if (events != null)
                    events.DoInspectorAddCommandBars(inspectorObj, this.folderName);
                object[] Parameters;
                // Bars are processed only when the module has a container and the captured folder
                // name differs from String.Empty.
                if (module.GetContainer() != null) {
                    if (folderName != String.Empty) {
                        try {
                            Parameters = new object[] {inspectorObj};
                            OBDELIXCommandBarAdvancedControl advControl;
                            OBDELIXOlInspectorCommandBar cmdBar;
                            foreach (IComponent comp in module.GetCommandBarList().GetValueList()) {
                                if (comp as OBDELIXOlInspectorCommandBar != null) {
                                    cmdBar = comp as OBDELIXOlInspectorCommandBar;
                                    cmdBar.AddinModule = module;
                                    // When a ribbon is present, only bars flagged UseForRibbon are
                                    // handled; the rest are skipped.
                                    if (!module.IsRibbonPresent || cmdBar.UseForRibbon) {
                                        cmdBar.CommandBarObj = null;
                                        // Built-in bars skip the visibility check. Custom bars are
                                        // shown or hidden by folder, folder list, item types and
                                        // this inspector's item class, and hidden bars skip the
                                        // rest of the loop.
                                        if (!cmdBar.BuiltIn) {
                                            if (!module.CheckInspectorCommandBarVisible(cmdBar.FolderName, this.folderName, cmdBar.FolderNames, cmdBar.ItemTypes, this.itemClass)) {
                                                cmdBar.SetVisible(false);
                                                continue;
                                            }
                                            else
                                                cmdBar.SetVisible(true);
                                        }
                                        // The live bar object is looked up by name before the bar
                                        // is connected or reconnected.
                                        cmdBar.CommandBarObj = module.FindCommandBarObj(cmdBar.CommandBarName);
                                        // A bar that is not yet connected is added through the
                                        // module. A bar that is already connected only has its
                                        // controls reconnected. IndexOf keeps each bar in
                                        // installedCommandBars once, whichever path it takes.
                                        if (!cmdBar._IsConnected) {
                                            module.InternalAddCmdBar(cmdBar, true);
                                            installedCommandBars.Add(cmdBar);
                                        }
                                        else
                                        {
                                            cmdBar.ReconnectControls();
                                            if (installedCommandBars.IndexOf(cmdBar) < 0)
                                                installedCommandBars.Add(cmdBar);
                                        }
                                        // Each advanced control with an adapter gets its
                                        // non-public instance method InspectorActivate called by
                                        // reflection, with the inspector as the argument.
                                        for (int i = 0; i < cmdBar.Controls.Count; i++)
                                            if (cmdBar.Controls[i] as OBDELIXCommandBarAdvancedControl != null)
                                            {
                                                advControl = cmdBar.Controls[i] as OBDELIXCommandBarAdvancedControl;
                                                if (advControl.ControlAdapter != null)
                                                    advControl.ControlAdapter.GetType().InvokeMember(
                                                        "InspectorActivate",
                                                        BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.InvokeMethod,
                                                        null,
                                                        advControl.ControlAdapter,
                                                        Parameters);
                                            }

                                        module.ScanOlInspectorControls(this.itemClass, cmdBar , cmdBar.Controls);
                                        
                                        // Built-in controls registered for this exact bar are
                                        // added after the bar's own controls.
                                        foreach(IComponent buildIn in module.GetBuiltInControlTagList().GetValueList())
                                            if (buildIn as OBDELIXBuiltInControl != null && (buildIn as OBDELIXBuiltInControl).CommandBar == cmdBar)
                                                module.InternalAddBuiltInControl(buildIn as OBDELIXBuiltInControl);
                                    }
                                }
                            }
                        } catch { }
                    }
                }
                // This and the later steps run even if bar processing threw, because the catch
                // above swallows the exception.
                if (events != null)
                    events.DoInspectorActivate(inspectorObj, this.folderName);
                if (module.CTPFactory != null)
                    module.AddCustomTaskPanes(inspectorObj, this.folderName);
                
                module.CommandBarsObj = null;
            }

            /// <summary>
            /// Clears the control interfaces of one control collection. canCleaned is true only
            /// when the last tracked inspector is closing. Buttons, combo boxes and popups are
            /// cleared only in that case, while advanced controls are always told InspectorClose
            /// and cleared. For example, with two inspectors open and one closing, only the
            /// advanced controls are touched.
            /// </summary>
            private void ReleaseInterfaces(OBDELIXBaseControlCollection controls, bool canCleaned)
            {
                OBDELIXCommandBarControl control;
                object[] Parameters = new object[] {inspectorObj};
                for (int i = 0; i < controls.Count; i++) 
                {
                    control = controls[i];
                    if (canCleaned && control as OBDELIXCommandBarButton != null)
                        control.ControlObj = null;
                    else 
                        if (canCleaned && control as OBDELIXCustomCommandBarComboBox != null)
                        control.ControlObj = null;
                    else
                        if (control as OBDELIXCommandBarAdvancedControl != null)
                    {
                        control.AsAdvancedControl.ControlAdapter.GetType().InvokeMember("InspectorClose",
                            BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.InvokeMethod,
                            null,
                            control.AsAdvancedControl.ControlAdapter,
                            Parameters);
                        control.ControlObj = null;
                    }
                    else
                        if (canCleaned && control as OBDELIXCommandBarPopup != null)
                    {
                        // Popups are cleared recursively, so nested controls follow the same rules
                        // before the popup's own interface is cleared.
                        ReleaseInterfaces(control.AsPopup.Controls, canCleaned);
                        control.ControlObj = null;
                    }
                }
            }

            /// <summary>
            /// Each bar has its own try/catch, so a failure on one bar does not stop the others.
            /// CommandBarObj is cleared only when canCleaned is true.
            /// </summary>
            private void ReleaseCommandBars(bool canCleaned)
            {
                for (int i = 0; i < installedCommandBars.Count; i++) 
                {
                    try 
                    {
                        ReleaseInterfaces((installedCommandBars[i] as OBDELIXCommandBar).Controls, canCleaned);
                        if (canCleaned)
                            (installedCommandBars[i] as OBDELIXCommandBar).CommandBarObj = null;
                    } catch { }
                }
            }

            /// <summary>
            /// Returns true except in one case: the host version contains no "12.", the inspector
            /// supports IOLEWindow, at least one explorer is tracked, and the item class matches
            /// olMail. In that case the result is true only when the window handle is nonzero and
            /// the window is not visible.
            /// </summary>
            private bool CanHandleInspectorClose()
            {
                if (Globals.IndexOfOBDELIXString(module.HostVersion, "12.") == -1 && inspectorObj as IOLEWindow != null && module.GetExplorerList().Count > 0 && module.CheckOlInspectorItemTypes(OBDELIXOlInspectorItemTypes.olMail, itemClass))
                {
                    IOLEWindow oleWindow = inspectorObj as IOLEWindow;
                    IntPtr hWnd = IntPtr.Zero;
                    oleWindow.GetWindow(out hWnd);
                    if (hWnd != IntPtr.Zero)
                        return !Win32.IsWindowVisible(hWnd);
                }
                return true;
            }

            /// <summary>
            /// Order matters here. Listeners and task panes are notified, and the bars saved, while
            /// inspectorObj is still set. Only after that is the sink released and removed. If this
            /// sink is no longer in the module list, for example because the Inspectors sink
            /// already cleared it, no cleanup happens here.
            /// </summary>
            internal void DoInspectorClose()
            {
                object oShell = null;

                if (events != null)
                    events.DoInspectorClose(inspectorObj, this.FolderName, this.itemClass);
                    
                if (module.CTPFactory != null)
                    module.SynchronizePanes(inspectorObj);

                try {
                    oShell = inspectorObj.CommandBars;
                    // The inspector's bars are saved against this item class and the shell
                    // reference is released in finally; a failure here is ignored.
                    module.SaveInspCommandBars(oShell as ICommandBars, this.itemClass);
                } catch { }
                finally {
                    if (oShell != null)
                        Globals.ReleaseComObject(oShell);
                }

                int index = module.GetInspectorList().IndexOf(this);
                
                if (index >= 0) 
                {
                    // Count is read before RemoveAt, so it is 1 exactly when this is the last
                    // tracked inspector. Only then are shared buttons, combo boxes and popups
                    // cleared.
                    ReleaseCommandBars(module.GetInspectorList().Count == 1);
                    module.GetInspectorList().RemoveAt(index);
                    RemoveConnection();
                    Dispose();
                }
            }
        }

        /// <summary>
        /// Sink variant used when the host version has none of the prefixes checked in
        /// DoNewInspector.
        /// </summary>
        [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
        public class OlInspectorEvents_SinkHelper : OlInspectorEvents_BaseLogic, IInspectorEvents
        {
            /// <summary>
            /// The item class passes straight to the base class, where activation and close logic
            /// use it.
            /// </summary>
            public OlInspectorEvents_SinkHelper(OBDELIXAddinModule module, int itemClass) : base(module, itemClass) { }
            
            ~OlInspectorEvents_SinkHelper()
            {
                Dispose();
            }

            /// <summary>
            /// The value ConnectTo uses to find this variant's connection point.
            /// </summary>
            protected override string GetGUID()
            {
                return "0006307D-0000-0000-C000-000000000046";
            }

            void IInspectorEvents.Activate()
            {
                DoInspectorActivate();
            }

            /// <summary>
            /// Deactivate is forwarded with the folder name captured at connect time; no
            /// command-bar work is done.
            /// </summary>
            void IInspectorEvents.Deactivate()
            {
                if (events != null)
                    events.DoInspectorDeactivate(inspectorObj, this.FolderName);
            }

            void IInspectorEvents.Close()
            {
                DoInspectorClose();
            }
        }

        /// <summary>
        /// Sink variant used when the host version starts with one of the prefixes checked in
        /// DoNewInspector. It adds window-state and page-change events.
        /// </summary>
        [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
        public class OlInspectorEvents_10_SinkHelper : OlInspectorEvents_BaseLogic, IInspectorEvents_10
        {
            public OlInspectorEvents_10_SinkHelper(OBDELIXAddinModule module, int itemClass) : base(module, itemClass) { }
    
            ~OlInspectorEvents_10_SinkHelper()
            {
                Dispose();
            }

            /// <summary>
            /// The value ConnectTo uses to find this variant's connection point.
            /// </summary>
            protected override string GetGUID()
            {
                return "0006302A-0000-0000-C000-000000000046";
            }


            /// <summary>
            /// Same activation logic as the plain variant; the int member returns 0 once the work
            /// is done.
            /// </summary>
            int IInspectorEvents_10.Activate()
            {
                DoInspectorActivate();
                return 0;
            }

            int IInspectorEvents_10.Deactivate()
            {
                if (events != null)
                    events.DoInspectorDeactivate(inspectorObj, this.FolderName);
                return 0;
            }

            /// <summary>
            /// Close runs the shared cleanup, which removes this sink from the module list,
            /// disconnects it and disposes it.
            /// </summary>
            int IInspectorEvents_10.Close()
            {
                DoInspectorClose();
                return 0;
            }

            /// <summary>
            /// The window-state events forward only the cancel flag, so a handler can veto the
            /// change.
            /// </summary>
            int IInspectorEvents_10.BeforeMaximize(ref bool cancel)
            {
                if (events != null)
                    events.DoInspectorBeforeMaximize(ref cancel);
                return 0;
            }

            int IInspectorEvents_10.BeforeMinimize(ref bool cancel)
            {
                if (events != null)
                    events.DoInspectorBeforeMinimize(ref cancel);
                return 0;    
            }

            int IInspectorEvents_10.BeforeMove(ref bool cancel)
            {
                if (events != null)
                    events.DoInspectorBeforeMove(ref cancel);
                return 0;    
            }

            int IInspectorEvents_10.BeforeSize(ref bool cancel)
            {
                if (events != null)
                    events.DoInspectorBeforeSize(ref cancel);
                return 0;    
            }

            /// <summary>
            /// The page name is passed by reference, so a handler can change it.
            /// </summary>
            void IInspectorEvents_10.PageChange(ref string activePageName)
            {
                if (events != null)
                    events.DoPageChange(ref activePageName);
            }
        }

        [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
        public partial class OlNameSpaceEvents_SinkHelper : INameSpaceEvents, IDisposable
        {
            /// <summary>
            /// m_Cookie is 0 while not advised; ConnectTo refuses a second connection while it is
            /// nonzero.
            /// </summary>
            private UCOMIConnectionPoint m_oConnectionPoint = null;
            private int m_Cookie = 0;
            /// <summary>
            /// Owner that supplies folder pages, folder-name lookup, item-type checks and error
            /// reporting.
            /// </summary>
            private OBDELIXAddinModule owner;
            
            public OlNameSpaceEvents_SinkHelper(OBDELIXAddinModule owner) : base() 
            {
                this.owner = owner;
            }

            ~OlNameSpaceEvents_SinkHelper()
            {
                Dispose();
            }

            private bool disposed = false;
            /// <summary>
            /// The namespace object from GetNamespace, held until RemoveConnection or Dispose
            /// releases it.
            /// </summary>
            private object _namespace = null;
            private OBDELIXOutlookAppEvents events = null;

            /// <summary>
            /// Releases at most once and does not call Unadvise; RemoveConnection does that.
            /// </summary>
            public void Dispose()
            {
                if (!this.disposed)
                {
                    this.disposed = true;
                    
                    if (_namespace != null)
                        Globals.ReleaseComObject(_namespace);
                    if (m_oConnectionPoint != null)
                        Globals.ReleaseComObject(m_oConnectionPoint);
                }
                GC.SuppressFinalize(this);
            }

            /// <summary>
            /// Gets the namespace through a late-bound GetNamespace("MAPI") call and advises on it.
            /// Any exception becomes a false result.
            /// </summary>
            internal bool ConnectTo(object app, object events)
            {
                if (m_Cookie != 0)
                    return false;

                if (events is OBDELIXOutlookAppEvents)
                    this.events = events as OBDELIXOutlookAppEvents;
                    
                lock (this)
                {
                    Guid riid;
                    UCOMIConnectionPointContainer oConnectionPointContainer;

                    try
                    {
                        _namespace = app.GetType().InvokeMember("GetNamespace", BindingFlags.Public | BindingFlags.Instance | BindingFlags.InvokeMethod,
                            null,
                            app,
                            new object[]{"MAPI"}
                            );

                        if (_namespace != null)
                        {
                            riid = new Guid("0006308C-0000-0000-C000-000000000046");
                            // This cast throws if the namespace object does not support connection
                            // points, and the catch returns false.
                            oConnectionPointContainer = (UCOMIConnectionPointContainer)_namespace;
                            oConnectionPointContainer.FindConnectionPoint(ref riid, out m_oConnectionPoint);

                            if (m_oConnectionPoint != null)
                                m_oConnectionPoint.Advise(this, out m_Cookie);
                            oConnectionPointContainer = null;
                        }
                        return (m_Cookie > 0);
                    }
                    catch
                    {
                        return false;
                    }
                }
            }

            /// <summary>
            /// Unadvises and releases under the lock. The finally block clears the state even if
            /// Unadvise throws.
            /// </summary>
            internal void RemoveConnection()
            {
                lock (this)
                {
                    try
                    {
                        if (m_Cookie != 0 && m_oConnectionPoint != null)
                        {
                            m_oConnectionPoint.Unadvise(m_Cookie);
                            Globals.ReleaseComObject(m_oConnectionPoint);
                            Globals.ReleaseComObject(_namespace);
                        }
                    }
                    catch
                    {
                    }
                    finally
                    {
                        m_Cookie = 0;
                        _namespace = null;
                        m_oConnectionPoint = null;
                    }
                }
            }

            #region INameSpaceEvents Members
            /// <summary>
            /// Adds option pages for the folder being shown. An item matches if its folder name
            /// equals the folder's full name, is "*" by CompareOBDELIXStrings, is empty, or is
            /// listed in FolderNames, and its item types fit the folder's DefaultItemType. Any
            /// exception goes to owner.DoError, and processing continues to the final notification.
            /// </summary>
            void INameSpaceEvents.OptionsPagesAdd(object pages, object folder)
            {
                int class_;
                try 
                {
                    class_ = Convert.ToInt32(folder.GetType().InvokeMember("DefaultItemType",
                        BindingFlags.GetProperty,
                        null,
                        folder,
                        null)
                        );
                    string folderName = owner.GetFullFolderName(folder, false);
                    if (folderName != String.Empty)
                    {
                        string pageName = "";
                        // Counter used only for untitled ProgID pages. For example, three matching
                        // ProgID items titled "", "Sync" and "" become "New Page 1", "Sync" and
                        // "New Page 2".
                        int i = 1;
                        foreach (OBDELIXOlFolderPage item in owner.FolderPages)
                        {
                            if (item.FolderName == folderName || Globals.CompareOBDELIXStrings(item.FolderName, "*") || item.FolderName == String.Empty || item.FolderNames.IndexOf(folderName) >= 0)
                                if (owner.CheckOlExplorerItemTypes(item.ItemTypes, class_)) 
                                {
                                    bool cancel = false;
                                    // Each matching page can be vetoed by a handler before it is
                                    // added.
                                    if (events != null)
                                        events.DoNamespaceBeforeOptionPageAdd(item, folder, ref cancel);
                                    if (!cancel)
                                    {
                                        // A non-empty ProgID takes priority. Otherwise a non-empty
                                        // PageType adds PageControl with PageTitle, and items with
                                        // neither are skipped.
                                        if (item.PageProgID != String.Empty) 
                                        {
                                            pageName = "New Page " + i.ToString();
                                            if (item.PageTitle != String.Empty) 
                                                pageName = item.PageTitle;
                                            else 
                                                i++;
                                            pages.GetType().InvokeMember(
                                                "Add",
                                                BindingFlags.InvokeMethod,
                                                null,
                                                pages,
                                                new object[] {item.PageProgID, pageName});
                                        } 
                                        else 
                                            if (item.PageType != String.Empty) 
                                            {
                                                pages.GetType().InvokeMember(
                                                    "Add",
                                                    BindingFlags.InvokeMethod,
                                                    null,
                                                    pages,
                                                    new object[] {item.PageControl, item.PageTitle});
                                            }
                                    }
                                }
                        }
                    }
                }
                catch(Exception ex)
                {
                    owner.DoError(this, ex);
                }

                // Fires even when page adding failed, so handlers can still add pages.
                if (events != null)
                    events.DoNamespaceOptionPagesAdd(pages, folder);
                
                // Both COM arguments are released after the final notification, so handlers must
                // not keep them.
                Globals.ReleaseComObject(folder);
                Globals.ReleaseComObject(pages);
            }

            #endregion
        }
    }
}
