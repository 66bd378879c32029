/*
 * Routes COM event notifications from the host application, its command bars and its reminders
 * into the add-in module. The three Word sink helpers share WordApplicationEvents_BaseLogic. On
 * each window activation, DoWindowActivate briefly points owner.CommandBarsObj at the document's
 * or the host's command bars, reconnects or adds the custom command bars and built-in controls
 * that apply, binds matching document modules to the document by a custom property, and then
 * clears that field. Most other handlers pass their arguments to the optional events object and
 * then release each COM argument. CommandBarsEvents_SinkHelper and RemindersEvents_SinkHelper
 * attach themselves through a connection point and keep the cookie that IsConnected reports.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Extensibility;
using System.Runtime.InteropServices;
using System.Reflection;
using Microsoft.Win32;

namespace ObroVik.MSO
{
    #region Utility Classes

    #region OBDELIXWordApplicationEvents People Class

    public partial class OBDELIXAddinModule : IRibbonExtensibility, IFormRegionStartup
    {
        #region http://support.microsoft.com/kb/555817/en-us
        public abstract partial class WordApplicationEvents_BaseLogic : IDisposable
        {
            /// <summary>
            /// Binds each document module whose property name and value match the document to that
            /// document. The custom property is read through the PropertyId of the first module for
            /// which the read succeeds, and that one name/value pair is then compared against every
            /// later module. Example: if module A's PropertyId is missing from the document, the
            /// lookup throws, propName stays empty and the loop moves on to module B, which tries
            /// its own PropertyId. Any exception, including one from the host's Visible query, is
            /// swallowed by the outer catch.
            /// </summary>
            private void DoConnectToControls(object document, DocumentActivateType atType)
            {
                // documentObj and activeWinName hold the document a module is already bound to and
                // that document's FullName; they are only used on window activation.
                object documentObj = null;
                string activeWinName = string.Empty;
                string propName = string.Empty;
                string propValue = string.Empty;
                string currDocName = string.Empty;

                // Holds the module of the current loop pass; it is reassigned for each document
                // module in owner.Modules.
                OBDELIXWordDocumentModule acm = null;

                try
                {
                    // Nothing is connected when no document is given or while the host application
                    // is not visible. Visible is read by late binding, so the host object's type
                    // isn't needed at compile time.
                    if ((document != null) && Convert.ToBoolean(owner.HostApplication.GetType().InvokeMember("Visible",
                        BindingFlags.GetProperty, null, owner.HostApplication, null)))
                    {
                        // The incoming document's FullName is the key for deciding whether an
                        // already connected module is bound to this same document.
                        currDocName = Convert.ToString(document.GetType().InvokeMember("FullName",
                          BindingFlags.GetProperty, null, document, null));

                        // Modules of other kinds in owner.Modules are ignored; only
                        // OBDELIXWordDocumentModule entries take part in binding.
                        foreach (OBDELIXAddinAdditionalModuleItem item in owner.Modules)
                            if (item.Module is OBDELIXWordDocumentModule)
                            {
                                acm = item.Module as OBDELIXWordDocumentModule;

                                // Only the first successful read fills propName and propValue, so
                                // the property is read from the document once and then reused for
                                // the later modules.
                                if (propName == string.Empty)
                                {
                                    IDocumentProperty prop = null;
                                    IDocumentProperties props = null;

                                    try
                                    {
                                        // CustomDocumentProperties is fetched by late binding and
                                        // indexed by the module's PropertyId. A missing property,
                                        // a failed cast to IDocumentProperties or a null Value
                                        // throws, and the empty catch below ignores it.
                                        props = document.GetType().InvokeMember("CustomDocumentProperties",
                                            BindingFlags.GetProperty, null, document, null) as IDocumentProperties;
                                        prop = props[acm.PropertyId];
                                        propName = prop.Name;
                                        propValue = prop.Value.ToString();
                                    }
                                    catch { /* do nothing */}
                                    finally
                                    {
                                        // Both wrappers are released whether or not the read
                                        // succeeded. The name and value were already copied to
                                        // strings, so nothing later needs them.
                                        if (prop != null)
                                            Globals.ReleaseComObject(prop);
                                        if (props != null)
                                            Globals.ReleaseComObject(props);
                                    }

                                    // With no property found yet, this module can't match. The
                                    // next module then gets its own chance to read the property.
                                    if (propName == string.Empty)
                                        continue;
                                }

                                // A module matches only when both the property name and the value
                                // agree with its PropertyId and PropertyValue.
                                if (Globals.CompareOBDELIXStrings(propName, acm.PropertyId) &&
                                    Globals.CompareOBDELIXStrings(propValue, acm.PropertyValue))
                                {
                                    // On window activation, a connected module that already holds
                                    // this very document is skipped, so returning to a window
                                    // doesn't reconnect it. A module connected to a different
                                    // document falls through and is rebound below.
                                    if ((atType == DocumentActivateType.atWindowActivate) && acm.IsConnected)
                                    {
                                        // The document the module is bound to now is read back so
                                        // its FullName can be compared with the incoming one.
                                        documentObj = acm.DocumentObj;
                                        activeWinName = Convert.ToString(documentObj.GetType().InvokeMember("FullName",
                                          BindingFlags.GetProperty, null, documentObj, null));

                                        if (Globals.CompareOBDELIXStrings(activeWinName, currDocName))
                                            continue;
                                    }

                                    // Only a successful ConnectTo leads to a follow-up, and only
                                    // atNew and atOpen have one. Window activation just rebinds
                                    // the module without calling DoNew or DoOpen.
                                    if (acm.ConnectTo(document))
                                        switch (atType)
                                        {
                                            case DocumentActivateType.atNew: acm.DoNew(); break;
                                            case DocumentActivateType.atOpen: acm.DoOpen(); break;
                                        }
                                }
                            }
                    }
                }
                catch { }
            }

            /// <summary>
            /// Handles a window switch. It refreshes custom command bars and built-in controls
            /// against the command bars now in effect. Then, in the finally block, it binds
            /// document modules, forwards the event, adds task panes and releases both COM
            /// arguments. There is no catch here, so an exception during the refresh still runs the
            /// finally block and then reaches the caller.
            /// </summary>
            internal void DoWindowActivate(object doc, object wn)
            {
                try
                {
                    // With a document, the document's own CommandBars are used; without one, the
                    // host application's are used. If the late-bound call throws, CommandBarsObj
                    // keeps its previous value. A result that isn't _ICommandBars becomes null.
                    if (doc != null)
                        try
                        {
                            owner.CommandBarsObj = doc.GetType().InvokeMember("CommandBars",
                                BindingFlags.GetProperty, null, doc, null) as _ICommandBars;
                        }
                        catch { /* do nothing */}
                    else
                        try
                        {
                            owner.CommandBarsObj = owner.HostApplication.GetType().InvokeMember("CommandBars",
                                BindingFlags.GetProperty, null, owner.HostApplication, null) as _ICommandBars;
                        }
                        catch { /* do nothing */}

                    // Command bars and built-in controls are processed only when the module has a
                    // container holding them.
                    if (owner.GetContainer() != null)
                    {
                        OBDELIXCommandBar cb = null;

                        // Explorer and inspector bars are skipped here. Every other
                        // OBDELIXCommandBar is attached to this module before the filters below
                        // run, so even filtered-out bars get AddinModule set.
                        foreach (IComponent item in owner.GetCommandBarList().GetValueList())
                            if (!(item is OBDELIXOlExplorerCommandBar || item is OBDELIXOlInspectorCommandBar))
                            {
                                if (item is OBDELIXCommandBar)
                                {
                                    cb = item as OBDELIXCommandBar;
                                    cb.AddinModule = owner;

                                    // When a ribbon is present, only bars flagged with
                                    // UseForRibbon are kept.
                                    if (owner.IsRibbonPresent && !cb.UseForRibbon)
                                        continue;

                                    // SupportedApps is a flag set, and the bar stays only if every
                                    // bit of HostType is in it. Example: SupportedApps 3 with
                                    // HostType 4 gives 3 & 4 = 0, which is not 4, so the bar is
                                    // skipped; SupportedApps 6 gives 6 & 4 = 4, so the bar is
                                    // kept.
                                    if ((cb.SupportedApps & owner.HostType) != owner.HostType)
                                        continue;

                                    // The live command bar object is looked up by the bar's name
                                    // and stored on the bar before its controls are reconnected or
                                    // the bar is added.
                                    cb.CommandBarObj = owner.FindCommandBarObj(cb.CommandBarName);

                                    // A bar that was connected earlier only has its controls
                                    // reconnected. Any other bar goes through InternalAddCmdBar.
                                    if (cb._IsConnected)
                                        cb.ReconnectControls();
                                    else
                                        owner.InternalAddCmdBar(cb, true);
                                }
                            }

                        // Built-in controls are re-added on every activation, after the custom
                        // bars have been handled.
                        foreach (IComponent item in owner.GetBuiltInControlTagList().GetValueList())
                            if (item is OBDELIXBuiltInControl)
                                owner.InternalAddBuiltInControl(item as OBDELIXBuiltInControl);
                    }
                }
                finally
                {
                    // Document modules are bound while CommandBarsObj still holds the command bars
                    // fetched above. The field is cleared right after, so that reference doesn't
                    // outlive this event.
                    DoConnectToControls(doc, DocumentActivateType.atWindowActivate);

                    owner.CommandBarsObj = null;

                    // Subscribers receive doc and wn before they are released at the end of this
                    // block.
                    if (events != null)
                        events.DoWindowActivate(doc, wn);
                    // Task panes are handled only when a task pane factory exists.
                    // ShowWindowsInTaskbar is read from the host first and stored on the module,
                    // and then AddCustomTaskPanes runs for this window.
                    if (owner.CTPFactory != null)
                    {
                        owner.ShowWindowsInTaskbar = Convert.ToBoolean(owner.HostApplication.GetType().InvokeMember("ShowWindowsInTaskbar",
                            BindingFlags.GetProperty, null, owner.HostApplication, null));
                        owner.AddCustomTaskPanes(wn, string.Empty);
                    }

                    // The release comes last because every step above still uses doc or wn.
                    Globals.ReleaseComObject(doc);
                    Globals.ReleaseComObject(wn);
                }
            }

            /// <summary>
            /// Broadcasts Quit by name, with no arguments, to each OBDELIXOfficeToolsSinkClass in
            /// the connection point found for Consts.OBDELIXOfficeToolsID. The optional events
            /// object then gets DoQuit. A missing connection point skips only the broadcast.
            /// </summary>
            internal void DoQuit()
            {
                ConnectionPoint sink = owner.FindSink(ObroVik.MSO.Consts.OBDELIXOfficeToolsID);

                if (sink != null)
                    foreach (OBDELIXOfficeToolsSinkClass oe in sink)
                        oe.DoEvent("Quit", null);

                if (events != null)
                    events.DoQuit();
            }

            /// <summary>
            /// Selects the follow-up in DoConnectToControls: atNew runs DoNew, atOpen runs DoOpen,
            /// and atWindowActivate skips modules already bound to the same document.
            /// </summary>
            private enum DocumentActivateType { atNew, atOpen, atWindowActivate, atClose, atSync }
        }
        #endregion

        #region WordApplicationEvents2

        /// <summary>
        /// Event sink for one version of the host's application events. With no class interface
        /// generated, COM sees only the interfaces it implements. Document open, new document,
        /// before-close, window activation and quit go to the shared base logic. The rest are
        /// forwarded to the events object when one is set, and their COM arguments are released
        /// afterwards.
        /// </summary>
        [ClassInterface(ClassInterfaceType.None)]
        public class WordApplicationEvents2_SinkHelper : WordApplicationEvents_BaseLogic, IWordApplicationEvents2
        {
            #region Constructor and Destructor

            /// <summary>
            /// All state lives in the base class, which receives the owning module.
            /// </summary>
            public WordApplicationEvents2_SinkHelper(OBDELIXAddinModule owner)
                : base(owner)
            {
                // do nothing
            }

            /// <summary>
            /// The finalizer falls back on the base class's Dispose.
            /// </summary>
            ~WordApplicationEvents2_SinkHelper()
            {
                Dispose();
            }


            #endregion

            #region Overrides

            /// <summary>
            /// Supplies the abstract GetGUID with this sink's fixed identifier; each of the three
            /// Word sinks returns a different one.
            /// </summary>
            protected override string GetGUID()
            {
                return "000209fe-0000-0000-c000-000000000046";
            }

            #endregion

            #region IWordApplicationEvents2 Members

            /// <summary>
            /// Before-close goes to the base logic together with the cancel flag, which is passed
            /// by reference.
            /// </summary>
            void IWordApplicationEvents2.DocumentBeforeClose(object doc, ref bool cancel)
            {
                DoDocumentBeforeClose(doc, ref cancel);
            }

            /// <summary>
            /// cancel is passed by reference, so a value set by a subscriber returns to the caller.
            /// doc is released whether or not a subscriber exists.
            /// </summary>
            void IWordApplicationEvents2.DocumentBeforePrint(object doc, ref bool cancel)
            {
                if (events != null)
                    events.DoDocumentBeforePrint(doc, ref cancel);

                Globals.ReleaseComObject(doc);
            }

            /// <summary>
            /// Both saveAsUI and cancel flow back to the caller after subscribers run. doc is
            /// released last.
            /// </summary>
            void IWordApplicationEvents2.DocumentBeforeSave(object doc, ref bool saveAsUI, ref bool cancel)
            {
                if (events != null)
                    events.DoDocumentBeforeSave(doc, ref saveAsUI, ref cancel);

                Globals.ReleaseComObject(doc);
            }

            /// <summary>
            /// No COM argument arrives with this event, so nothing is released.
            /// </summary>
            void IWordApplicationEvents2.DocumentChange()
            {
                if (events != null)
                    events.DoDocumentChange();
            }

            /// <summary>
            /// Opening is handled by the base logic, which receives the raw document reference.
            /// </summary>
            void IWordApplicationEvents2.DocumentOpen(object doc)
            {
                DoDocumentOpen(doc);
            }

            void IWordApplicationEvents2.NewDocument(object doc)
            {
                DoNewDocument(doc);
            }

            /// <summary>
            /// Quit is handled in the base class, which broadcasts it before notifying the events
            /// object.
            /// </summary>
            void IWordApplicationEvents2.Quit()
            {
                DoQuit();
            }

            /// <summary>
            /// Startup carries no argument and only reaches the events object.
            /// </summary>
            void IWordApplicationEvents2.Startup()
            {
                if (events != null)
                    events.DoStartup();
            }

            /// <summary>
            /// Window activation takes the full refresh path in the base class, and that method
            /// releases doc and wn itself.
            /// </summary>
            void IWordApplicationEvents2.WindowActivate(object doc, object wn)
            {
                DoWindowActivate(doc, wn);
            }

            /// <summary>
            /// The selection wrapper is released after subscribers run, so a handler must not keep
            /// it.
            /// </summary>
            void IWordApplicationEvents2.WindowBeforeDoubleClick(object sel, ref bool cancel)
            {
                if (events != null)
                    events.DoWindowBeforeDoubleClick(sel, ref cancel);

                Globals.ReleaseComObject(sel);
            }

            void IWordApplicationEvents2.WindowBeforeRightClick(object sel, ref bool cancel)
            {
                if (events != null)
                    events.DoWindowBeforeRightClick(sel, ref cancel);

                Globals.ReleaseComObject(sel);
            }

            /// <summary>
            /// Deactivation only forwards the event; no command bars or modules are touched.
            /// </summary>
            void IWordApplicationEvents2.WindowDeactivate(object doc, object wn)
            {
                if (events != null)
                    events.DoWindowDeactivate(doc, wn);

                Globals.ReleaseComObject(doc);
                Globals.ReleaseComObject(wn);
            }

            /// <summary>
            /// Selection changes follow the same forward-then-release order as the click events.
            /// </summary>
            void IWordApplicationEvents2.WindowSelectionChange(object sel)
            {
                if (events != null)
                    events.DoWindowSelectionChange(sel);

                Globals.ReleaseComObject(sel);
            }

            #endregion
        }

        #endregion

        #region WordApplicationEvents3

        /// <summary>
        /// Uses the same routing as the previous sink and adds the e-postage, mail merge and
        /// window-size events. Each added event is forwarded and then releases its document
        /// argument and any second COM object.
        /// </summary>
        [ClassInterface(ClassInterfaceType.None)]
        public class WordApplicationEvents3_SinkHelper : WordApplicationEvents_BaseLogic, IWordApplicationEvents3
        {
            #region Constructor and Destructor

            public WordApplicationEvents3_SinkHelper(OBDELIXAddinModule owner)
                : base(owner)
            {
                // do nothing
            }

            /// <summary>
            /// The finalizer falls back on the base class's Dispose, as in the other sinks.
            /// </summary>
            ~WordApplicationEvents3_SinkHelper()
            {
                Dispose();
            }

            #endregion

            #region Overrides

            /// <summary>
            /// Supplies GetGUID with this sink's own fixed identifier.
            /// </summary>
            protected override string GetGUID()
            {
                return "00020A00-0000-0000-C000-000000000046";
            }

            #endregion

            #region IWordApplicationEvents3 Members

            /// <summary>
            /// As in the other sinks, before-close passes straight to the base logic with cancel by
            /// reference.
            /// </summary>
            void IWordApplicationEvents3.DocumentBeforeClose(object doc, ref bool cancel)
            {
                DoDocumentBeforeClose(doc, ref cancel);
            }

            void IWordApplicationEvents3.DocumentBeforePrint(object doc, ref bool cancel)
            {
                if (events != null)
                    events.DoDocumentBeforePrint(doc, ref cancel);

                Globals.ReleaseComObject(doc);
            }

            void IWordApplicationEvents3.DocumentBeforeSave(object doc, ref bool saveAsUI, ref bool cancel)
            {
                if (events != null)
                    events.DoDocumentBeforeSave(doc, ref saveAsUI, ref cancel);

                Globals.ReleaseComObject(doc);
            }

            void IWordApplicationEvents3.DocumentChange()
            {
                if (events != null)
                    events.DoDocumentChange();
            }

            void IWordApplicationEvents3.DocumentOpen(object doc)
            {
                DoDocumentOpen(doc);
            }

            void IWordApplicationEvents3.NewDocument(object doc)
            {
                DoNewDocument(doc);
            }

            void IWordApplicationEvents3.Quit()
            {
                DoQuit();
            }

            void IWordApplicationEvents3.Startup()
            {
                if (events != null)
                    events.DoStartup();
            }

            /// <summary>
            /// The base method refreshes command bars, binds modules and releases both arguments.
            /// </summary>
            void IWordApplicationEvents3.WindowActivate(object doc, object wn)
            {
                DoWindowActivate(doc, wn);
            }

            void IWordApplicationEvents3.WindowBeforeDoubleClick(object sel, ref bool cancel)
            {
                if (events != null)
                    events.DoWindowBeforeDoubleClick(sel, ref cancel);

                Globals.ReleaseComObject(sel);
            }

            void IWordApplicationEvents3.WindowBeforeRightClick(object sel, ref bool cancel)
            {
                if (events != null)
                    events.DoWindowBeforeRightClick(sel, ref cancel);

                Globals.ReleaseComObject(sel);
            }

            void IWordApplicationEvents3.WindowDeactivate(object doc, object wn)
            {
                if (events != null)
                    events.DoWindowDeactivate(doc, wn);

                Globals.ReleaseComObject(doc);
                Globals.ReleaseComObject(wn);
            }

            void IWordApplicationEvents3.WindowSelectionChange(object sel)
            {
                if (events != null)
                    events.DoWindowSelectionChange(sel);

                Globals.ReleaseComObject(sel);
            }

            /// <summary>
            /// Each event added in this sink forwards first and releases last, so the document
            /// stays valid while subscribers run.
            /// </summary>
            void IWordApplicationEvents3.EPostagePropertyDialog(object document)
            {
                if (events != null)
                    events.DoEPostagePropertyDialog(document);

                Globals.ReleaseComObject(document);
            }

            void IWordApplicationEvents3.EPostageInsert(object document)
            {
                if (events != null)
                    events.DoEPostageInsert(document);

                Globals.ReleaseComObject(document);
            }

            /// <summary>
            /// Both the source document and the merged result document are released.
            /// </summary>
            void IWordApplicationEvents3.MailMergeAfterMerge(object document, object documentResult)
            {
                if (events != null)
                    events.DoMailMergeAfterMerge(document, documentResult);

                Globals.ReleaseComObject(document);
                Globals.ReleaseComObject(documentResult);
            }
            void IWordApplicationEvents3.MailMergeAfterRecordMerge(object document)
            {
                if (events != null)
                    events.DoMailMergeAfterRecordMerge(document);

                Globals.ReleaseComObject(document);
            }

            /// <summary>
            /// startRecord and endRecord are passed by value, so cancel is the only value
            /// subscribers can send back.
            /// </summary>
            void IWordApplicationEvents3.MailMergeBeforeMerge(object document, long startRecord, long endRecord, ref bool cancel)
            {
                if (events != null)
                    events.DoMailMergeBeforeMerge(document, startRecord, endRecord, ref cancel);

                Globals.ReleaseComObject(document);
            }

            void IWordApplicationEvents3.MailMergeBeforeRecordMerge(object document, ref bool cancel)
            {
                if (events != null)
                    events.DoMailMergeBeforeRecordMerge(document, ref cancel);

                Globals.ReleaseComObject(document);
            }

            void IWordApplicationEvents3.MailMergeDataSourceLoad(object document)
            {
                if (events != null)
                    events.DoMailMergeDataSourceLoad(document);

                Globals.ReleaseComObject(document);
            }

            /// <summary>
            /// handled is passed by reference and returns to the caller after subscribers run.
            /// </summary>
            void IWordApplicationEvents3.MailMergeDataSourceValidate(object document, ref bool handled)
            {
                if (events != null)
                    events.DoMailMergeDataSourceValidate(document, ref handled);

                Globals.ReleaseComObject(document);
            }

            void IWordApplicationEvents3.MailMergeWizardSendToCustom(object document)
            {
                if (events != null)
                    events.DoMailMergeWizardSendToCustom(document);

                Globals.ReleaseComObject(document);
            }

            /// <summary>
            /// fromState, toState and handled are all passed by reference, so values set by
            /// subscribers go back to the caller.
            /// </summary>
            void IWordApplicationEvents3.MailMergeWizardStateChange(object document, ref int fromState, ref int toState, ref bool handled)
            {
                if (events != null)
                    events.DoMailMergeWizardStateChange(document, ref fromState, ref toState, ref handled);

                Globals.ReleaseComObject(document);
            }

            /// <summary>
            /// window is a second COM object here, and it is released along with the document.
            /// </summary>
            void IWordApplicationEvents3.WindowSize(object document, object window)
            {
                if (events != null)
                    events.DoWindowSize(document, window);

                Globals.ReleaseComObject(document);
                Globals.ReleaseComObject(window);
            }

            #endregion
        }

        #endregion

        #region WordApplicationEvents4

        /// <summary>
        /// Extends the previous sink's set with XML selection and validation, document sync, the
        /// extended e-postage insert and a second data-source validation event.
        /// </summary>
        [ClassInterface(ClassInterfaceType.None)]
        public class WordApplicationEvents4_SinkHelper : WordApplicationEvents_BaseLogic, IWordApplicationEvents4
        {
            #region Constructor and Destructor

            public WordApplicationEvents4_SinkHelper(OBDELIXAddinModule owner)
                : base(owner)
            {
                // do nothing
            }

            /// <summary>
            /// The finalizer falls back on the base class's Dispose.
            /// </summary>
            ~WordApplicationEvents4_SinkHelper()
            {
                Dispose();
            }

            #endregion

            #region Overrides

            protected override string GetGUID()
            {
                // Supplies GetGUID with this sink's own fixed identifier.
                return "00020A01-0000-0000-C000-000000000046";
            }

            #endregion

            #region IWordApplicationEvents4 Members

            void IWordApplicationEvents4.DocumentBeforeClose(object doc, ref bool cancel)
            {
                DoDocumentBeforeClose(doc, ref cancel);
            }

            void IWordApplicationEvents4.DocumentBeforePrint(object doc, ref bool cancel)
            {
                if (events != null)
                    events.DoDocumentBeforePrint(doc, ref cancel);

                Globals.ReleaseComObject(doc);
            }

            void IWordApplicationEvents4.DocumentBeforeSave(object doc, ref bool saveAsUI, ref bool cancel)
            {
                if (events != null)
                    events.DoDocumentBeforeSave(doc, ref saveAsUI, ref cancel);

                Globals.ReleaseComObject(doc);
            }

            /// <summary>
            /// Unlike the other two sinks, DocumentChange here goes through the base class's
            /// DoDocumentChange rather than straight to the events object.
            /// </summary>
            void IWordApplicationEvents4.DocumentChange()
            {
                DoDocumentChange();
            }

            void IWordApplicationEvents4.DocumentOpen(object doc)
            {
                DoDocumentOpen(doc);
            }

            void IWordApplicationEvents4.NewDocument(object doc)
            {
                DoNewDocument(doc);
            }

            void IWordApplicationEvents4.Quit()
            {
                DoQuit();
            }

            void IWordApplicationEvents4.Startup()
            {
                if (events != null)
                    events.DoStartup();
            }

            /// <summary>
            /// Same full refresh path as the other sinks; the base method releases doc and wn.
            /// </summary>
            void IWordApplicationEvents4.WindowActivate(object doc, object wn)
            {
                DoWindowActivate(doc, wn);
            }

            void IWordApplicationEvents4.WindowBeforeDoubleClick(object sel, ref bool cancel)
            {
                if (events != null)
                    events.DoWindowBeforeDoubleClick(sel, ref cancel);

                Globals.ReleaseComObject(sel);
            }

            void IWordApplicationEvents4.WindowBeforeRightClick(object sel, ref bool cancel)
            {
                if (events != null)
                    events.DoWindowBeforeRightClick(sel, ref cancel);

                Globals.ReleaseComObject(sel);
            }

            void IWordApplicationEvents4.WindowDeactivate(object doc, object wn)
            {
                if (events != null)
                    events.DoWindowDeactivate(doc, wn);

                Globals.ReleaseComObject(doc);
                Globals.ReleaseComObject(wn);
            }

            void IWordApplicationEvents4.WindowSelectionChange(object sel)
            {
                if (events != null)
                    events.DoWindowSelectionChange(sel);

                Globals.ReleaseComObject(sel);
            }

            void IWordApplicationEvents4.EPostagePropertyDialog(object document)
            {
                if (events != null)
                    events.DoEPostagePropertyDialog(document);

                Globals.ReleaseComObject(document);
            }

            void IWordApplicationEvents4.EPostageInsert(object document)
            {
                if (events != null)
                    events.DoEPostageInsert(document);

                Globals.ReleaseComObject(document);
            }

            void IWordApplicationEvents4.MailMergeAfterMerge(object document, object documentResult)
            {
                if (events != null)
                    events.DoMailMergeAfterMerge(document, documentResult);

                Globals.ReleaseComObject(document);
                Globals.ReleaseComObject(documentResult);
            }

            void IWordApplicationEvents4.MailMergeAfterRecordMerge(object document)
            {
                if (events != null)
                    events.DoMailMergeAfterRecordMerge(document);

                Globals.ReleaseComObject(document);
            }

            void IWordApplicationEvents4.MailMergeBeforeMerge(object document, long startRecord, long endRecord, ref bool cancel)
            {
                if (events != null)
                    events.DoMailMergeBeforeMerge(document, startRecord, endRecord, ref cancel);

                Globals.ReleaseComObject(document);
            }

            void IWordApplicationEvents4.MailMergeBeforeRecordMerge(object document, ref bool cancel)
            {
                if (events != null)
                    events.DoMailMergeBeforeRecordMerge(document, ref cancel);

                Globals.ReleaseComObject(document);
            }

            void IWordApplicationEvents4.MailMergeDataSourceLoad(object document)
            {
                if (events != null)
                    events.DoMailMergeDataSourceLoad(document);

                Globals.ReleaseComObject(document);
            }

            void IWordApplicationEvents4.MailMergeDataSourceValidate(object document, ref bool handled)
            {
                if (events != null)
                    events.DoMailMergeDataSourceValidate(document, ref handled);

                Globals.ReleaseComObject(document);
            }

            void IWordApplicationEvents4.MailMergeWizardSendToCustom(object document)
            {
                if (events != null)
                    events.DoMailMergeWizardSendToCustom(document);

                Globals.ReleaseComObject(document);
            }

            void IWordApplicationEvents4.MailMergeWizardStateChange(object document, ref int fromState, ref int toState, ref bool handled)
            {
                if (events != null)
                    events.DoMailMergeWizardStateChange(document, ref fromState, ref toState, ref handled);

                Globals.ReleaseComObject(document);
            }

            void IWordApplicationEvents4.WindowSize(object document, object window)
            {
                if (events != null)
                    events.DoWindowSize(document, window);

                Globals.ReleaseComObject(document);
                Globals.ReleaseComObject(window);
            }

            /// <summary>
            /// reason is passed by reference. All three COM arguments are released after
            /// forwarding, even when no subscriber exists.
            /// </summary>
            void IWordApplicationEvents4.XMLSelectionChange(object selection, object oldXMLNode, object newXMLNode, ref long reason)
            {
                if (events != null)
                    events.DoXMLSelectionChange(selection, oldXMLNode, newXMLNode, ref reason);

                Globals.ReleaseComObject(selection);
                Globals.ReleaseComObject(oldXMLNode);
                Globals.ReleaseComObject(newXMLNode);
            }

            /// <summary>
            /// The node is released after subscribers run.
            /// </summary>
            void IWordApplicationEvents4.XMLValidationError(object xmlNode)
            {
                if (events != null)
                    events.DoXMLValidationError(xmlNode);

                Globals.ReleaseComObject(xmlNode);
            }

            /// <summary>
            /// Document sync is handed to the base logic with its sync type, and this method
            /// releases nothing.
            /// </summary>
            void IWordApplicationEvents4.DocumentSync(object document, OBDELIXSyncEventType syncEventType)
            {
                DoDocumentSync(document, syncEventType);
            }

            /// <summary>
            /// Only the document is a COM object. The positions, sizes, strings and flag are plain
            /// values, and fCancel returns to the caller.
            /// </summary>
            void IWordApplicationEvents4.EPostageInsertEx(object document, int cpDeliveryAddrStart, int cpDeliveryAddrEnd, int cpReturnAddrStart, int cpReturnAddrEnd, int xaWidth, int yaHeight, string bstrPrinterName, string bstrPaperFeed, bool fPrint, ref bool fCancel)
            {
                if (events != null)
                    events.DoEPostageInsertEx(document, cpDeliveryAddrStart, cpDeliveryAddrEnd, cpReturnAddrStart, cpReturnAddrEnd, xaWidth, yaHeight, bstrPrinterName, bstrPaperFeed, fPrint, ref fCancel);

                Globals.ReleaseComObject(document);
            }

            /// <summary>
            /// Same pattern as the first data-source validation event: handled is passed by
            /// reference and doc is released last.
            /// </summary>
            void IWordApplicationEvents4.MailMergeDataSourceValidate2(object doc, ref bool handled)
            {
                if (events != null)
                    events.DoMailMergeDataSourceValidate2(doc, ref handled);

                Globals.ReleaseComObject(doc);
            }

            #endregion
        }

        #endregion


        #region CommandBarsEvents

        /// <summary>
        /// Listens for the command bars update event through a connection point and forwards it to
        /// an OBDELIXOutlookAppEvents object. ConnectTo must succeed before any OnUpdate arrives,
        /// and RemoveConnection unadvises. Dispose only releases the connection point wrapper.
        /// </summary>
        [ClassInterface(ClassInterfaceType.None)]
        public class CommandBarsEvents_SinkHelper : ICommandBarsEvents, IDisposable
        {
            /// <summary>
            /// The connection point and its cookie together identify the advise; a cookie of 0
            /// means not connected.
            /// </summary>
            private System.Runtime.InteropServices.UCOMIConnectionPoint m_oConnectionPoint = null;
            private int m_Cookie = 0;
            /// <summary>
            /// The owning module is stored here.
            /// </summary>
            private OBDELIXAddinModule module;

            public CommandBarsEvents_SinkHelper(OBDELIXAddinModule module)
            {
                m_oConnectionPoint = null;
                m_Cookie = 0;
                this.module = module;
            }

            ~CommandBarsEvents_SinkHelper()
            {
                Dispose();
            }

            bool disposed = false;

            #region IDisposable Members

            /// <summary>
            /// The disposed flag keeps the wrapper from being released twice. SuppressFinalize
            /// stops the finalizer from running Dispose again after an explicit call.
            /// </summary>
            public void Dispose()
            {
                if (!disposed)
                {
                    disposed = true;

                    if (m_oConnectionPoint != null)
                        Globals.ReleaseComObject(m_oConnectionPoint);
                }
                GC.SuppressFinalize(this);
            }

            #endregion

            /// <summary>
            /// Reports an active advise. The cookie is set only by a successful Advise and is reset
            /// to 0 by RemoveConnection.
            /// </summary>
            public bool IsConnected
            {
                get
                {
                    return m_Cookie > 0;
                }
            }

            /// <summary>
            /// Receives OnUpdate. It stays null when ConnectTo was given an object of any other
            /// type, and updates are then dropped.
            /// </summary>
            OBDELIXOutlookAppEvents events = null;
            /// <summary>
            /// Returns false at once when already connected, so a second call never advises twice.
            /// The events argument is stored before the connection is tried, so it is kept even if
            /// connecting fails. Any exception gives false.
            /// </summary>
            internal bool ConnectTo(object commandBars, object events)
            {
                if (m_Cookie != 0)
                    return false;

                if (events is OBDELIXOutlookAppEvents)
                    this.events = events as OBDELIXOutlookAppEvents;

                try
                {
                    // The lock serializes the find-and-advise steps with the unadvise in
                    // RemoveConnection on the same sink.
                    lock (this)
                        if (commandBars != null)
                        {
                            // Query command bars for IConnection pointer.
                            Guid g = new Guid("000C0352-0000-0000-C000-000000000046");
                            // A command bars object that doesn't expose the connection point
                            // container interface yields null here, and the method returns false
                            // without throwing.
                            UCOMIConnectionPointContainer cpContainer = commandBars as UCOMIConnectionPointContainer;
                            if (cpContainer != null)
                            {
                                cpContainer.FindConnectionPoint(ref g, out m_oConnectionPoint);
                                if (m_oConnectionPoint != null)
                                    // Register for event notifications.
                                    m_oConnectionPoint.Advise(this, out m_Cookie);

                                cpContainer = null;
                            }
                        }
                    // Success is judged by the cookie alone, so a connection point that was found
                    // but not advised still returns false.
                    return (m_Cookie > 0);
                }
                catch
                {
                    return false;
                }
            }

            /// <summary>
            /// Unadvises and releases only when both a cookie and a connection point exist. The
            /// finally block resets both fields even if Unadvise throws, so the sink can connect
            /// again.
            /// </summary>
            internal void RemoveConnection()
            {
                try
                {
                    lock (this)
                        if ((m_Cookie != 0) && (m_oConnectionPoint != null))
                        {
                            // Remove the sample as a "listener" for CommandBar events.
                            m_oConnectionPoint.Unadvise(m_Cookie);
                            Globals.ReleaseComObject(m_oConnectionPoint);
                        }
                }
                catch { /* do nothing */}
                finally
                {
                    m_Cookie = 0;
                    m_oConnectionPoint = null;
                }
            }


            #region ICommmandbarsEvents Members

            /// <summary>
            /// Forwarded only when a compatible events object was given to ConnectTo.
            /// </summary>
            void ICommandBarsEvents.OnUpdate()
            {
                if (events != null)
                    events.DoCommandBarsUpdate();
            }

            #endregion
        }
        #endregion
        #region RemindersEvents

        /// <summary>
        /// Uses the same connection pattern for reminders events. It also holds the reminders
        /// object given to ConnectTo and releases it in RemoveConnection or Dispose.
        /// </summary>
        [ClassInterface(ClassInterfaceType.None)]
        public class RemindersEvents_SinkHelper : IRemindersEvents, IDisposable
        {
            #region Vars
            /// <summary>
            /// As in the command bars sink, the pair identifies the advise, and a cookie of 0 means
            /// not connected.
            /// </summary>
            private System.Runtime.InteropServices.UCOMIConnectionPoint m_oConnectionPoint = null;
            private int m_Cookie = 0;
            private OBDELIXAddinModule owner;
            #endregion

            #region Constructors and Destructors
            public RemindersEvents_SinkHelper(OBDELIXAddinModule owner)
            {
                m_oConnectionPoint = null;
                m_Cookie = 0;
                this.owner = owner;
            }

            ~RemindersEvents_SinkHelper()
            {
                Dispose();
            }
            #endregion

            #region IDisposable Members
            bool disposed = false;

            /// <summary>
            /// Releases the reminders object and the connection point wrapper once, guarded by the
            /// disposed flag, and suppresses finalization on every call.
            /// </summary>
            public void Dispose()
            {
                if (!disposed)
                {
                    disposed = true;

                    if (remindersObj != null)
                        Globals.ReleaseComObject(remindersObj);

                    if (m_oConnectionPoint != null)
                        Globals.ReleaseComObject(m_oConnectionPoint);
                }
                GC.SuppressFinalize(this);
            }
            #endregion

            #region Props
            public bool IsConnected
            {
                get
                {
                    return m_Cookie > 0;
                }
            }
            #endregion

            /// <summary>
            /// Set by ConnectTo and released by Dispose. RemoveConnection releases it together with
            /// the connection point when an advise exists, and always clears the field.
            /// </summary>
            object remindersObj = null;
            OBDELIXOutlookAppEvents events = null;

            #region Methods
            /// <summary>
            /// Follows the same contract as the command bars sink: false when already connected,
            /// false on any exception, otherwise true only if Advise produced a cookie.
            /// </summary>
            internal bool ConnectTo(object reminders, object events)
            {
                if (m_Cookie != 0)
                    return false;

                if (events is OBDELIXOutlookAppEvents)
                    this.events = events as OBDELIXOutlookAppEvents;

                try
                {
                    lock (this)
                    {
                        // The reminders object is stored before the container check, so it is held
                        // even if the cast or the lookup fails.
                        remindersObj = reminders;
                        if (remindersObj != null)
                        {
                            // Query reminders for IConnection pointer.
                            Guid g = new Guid("000630B2-0000-0000-C000-000000000046");
                            // An object without the connection point container interface gives
                            // null, and the method then returns false.
                            UCOMIConnectionPointContainer cpContainer = remindersObj as UCOMIConnectionPointContainer;
                            if (cpContainer != null)
                            {
                                cpContainer.FindConnectionPoint(ref g, out m_oConnectionPoint);
                                if (m_oConnectionPoint != null)
                                    // Register for event notifications.
                                    m_oConnectionPoint.Advise(this, out m_Cookie);

                                cpContainer = null;
                            }
                        }
                    }
                    return (m_Cookie > 0);
                }
                catch
                {
                    return false;
                }
            }

            /// <summary>
            /// Unadvises, then releases the connection point and the reminders object, only when a
            /// cookie and a connection point both exist. The finally block clears all three fields
            /// regardless, so ConnectTo can run again.
            /// </summary>
            internal void RemoveConnection()
            {
                try
                {
                    lock (this)
                        if ((m_Cookie != 0) && (m_oConnectionPoint != null))
                        {
                            // Remove the sample as a "listener" for Reminders events.
                            m_oConnectionPoint.Unadvise(m_Cookie);
                            Globals.ReleaseComObject(m_oConnectionPoint);
                            Globals.ReleaseComObject(remindersObj);
                        }
                }
                catch { /* do nothing */}
                finally
                {
                    m_Cookie = 0;
                    remindersObj = null;
                    m_oConnectionPoint = null;
                }
            }
            #endregion


            #region IRemindersEvents Members

            /// <summary>
            /// cancel returns to the caller, and there is no COM argument to release.
            /// </summary>
            void IRemindersEvents.BeforeReminderShow(ref bool cancel)
            {
                if (events != null)
                    events.DoBeforeReminderShow(ref cancel);
            }

            /// <summary>
            /// Each reminder argument is released after forwarding, so subscribers must not keep
            /// it.
            /// </summary>
            void IRemindersEvents.ReminderAdd(object reminderObj)
            {
                if (events != null)
                    events.DoReminderAdd(reminderObj);

                Globals.ReleaseComObject(reminderObj);
            }

            void IRemindersEvents.ReminderChange(object reminderObj)
            {
                if (events != null)
                    events.DoReminderChange(reminderObj);

                Globals.ReleaseComObject(reminderObj);
            }

            void IRemindersEvents.ReminderFire(object reminderObj)
            {
                if (events != null)
                    events.DoReminderFire(reminderObj);

                Globals.ReleaseComObject(reminderObj);
            }

            /// <summary>
            /// This event carries no argument, so nothing is released.
            /// </summary>
            void IRemindersEvents.ReminderRemove()
            {
                if (events != null)
                    events.DoReminderRemove();
            }

            /// <summary>
            /// A snoozed reminder follows the same forward-then-release order.
            /// </summary>
            void IRemindersEvents.Snooze(object reminderObj)
            {
                if (events != null)
                    events.DoSnooze(reminderObj);

                Globals.ReleaseComObject(reminderObj);
            }

            #endregion
        }

        #endregion
        #region http://support.microsoft.com/kb/555820/en-us
        [ClassInterface(ClassInterfaceType.None)]
        public abstract partial class OlApplicationEvents_BaseLogic : IDisposable
        {
            #region Vars
            /// <summary>
            /// Holds the same connection point and cookie pair as the other sinks, plus the owner
            /// and the host version string passed to the constructor.
            /// </summary>
            private System.Runtime.InteropServices.UCOMIConnectionPoint m_oConnectionPoint = null;
            private int m_Cookie = 0;
            private OBDELIXAddinModule owner;
            private string hostVersion;

            #endregion

            /// <summary>
            /// Each derived sink supplies its own identifier here.
            /// </summary>
            protected abstract string GetGUID();

            bool disposed = false;

            /// <summary>
            /// Protected so derived sinks can forward events to it when it is set.
            /// </summary>
            protected OBDELIXOutlookAppEvents events = null;
            /// <summary>
            /// Created in the constructor, so it is never null when Dispose runs.
            /// </summary>
            private RemindersEvents_SinkHelper remindersCollection = null;

            #region Cnstr
            /// <summary>
            /// Every instance owns a reminders sink from construction. That sink starts
            /// unconnected, with cookie 0, until its ConnectTo succeeds.
            /// </summary>
            public OlApplicationEvents_BaseLogic(OBDELIXAddinModule owner, string hostVersion)
            {
                m_oConnectionPoint = null;
                m_Cookie = 0;

                this.owner = owner;

                remindersCollection = new RemindersEvents_SinkHelper(this.owner);

                this.hostVersion = hostVersion;
            }
            #endregion

            #region IDisposable Members


            /// <summary>
            /// Disposes the reminders sink first, then releases this sink's own connection point
            /// wrapper. After the first call, the flag leaves only SuppressFinalize to run.
            /// </summary>
            public void Dispose()
            {
                if (!disposed)
                {
                    disposed = true;

                    remindersCollection.Dispose();

                    if (m_oConnectionPoint != null)
                        Globals.ReleaseComObject(m_oConnectionPoint);
                }
                GC.SuppressFinalize(this);
            }

            #endregion
        }

        #endregion

    }
    #endregion

    #endregion
}
