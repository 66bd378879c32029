/*
 * Receives COM events from the IProjectApplicationEvents2, IPowerPointApplicationEvents and
 * IVisioApplicationEvents interfaces and passes each one to a matching managed events object, then
 * releases the COM arguments once that object has returned. The PowerPoint and Visio helpers
 * subscribe themselves. Each casts the host application to a connection point container, finds the
 * event interface by its ID and calls Advise with itself as the sink. The returned cookie marks
 * the live connection, and RemoveConnection clears it. Each handler reads an events field that
 * stays null unless ConnectTo received an object of the right type; in that case events still
 * arrive but are only released. On application close or quit, the Office tools sinks found through
 * the owner are also sent a Quit event.
 */
using System;
using Extensibility;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using System.Reflection;
using System.Windows.Forms;

namespace ObroVik.MSO
{
    partial class OBDELIXAddinModule
    {
        public partial class ProjectApplicationEvents2_SinkHelper : ProjectApplicationEvents_BaseLogic, IProjectApplicationEvents2
        {
            /// <summary>
            /// Every Project handler follows one pattern: it forwards to the events object when one
            /// is set, then releases the COM object arguments. The forwarded handler must therefore
            /// not hold on to those objects after it returns. targetPage is passed by reference, so
            /// a new value set by the handler flows back out through this call.
            /// </summary>
            void IProjectApplicationEvents2.LoadWebPage(object Window, ref string targetPage)
            {
                if (null != this.events)
                    this.events.DoLoadWebPage(Window, ref targetPage);
                // Window is released after the forward even when no events object is set, so its
                // reference count drops on every call.
                Globals.ReleaseComObject(Window);
            }

            /// <summary>
            /// No COM object arrives with this event, so there is nothing to release after the
            /// forward.
            /// </summary>
            void IProjectApplicationEvents2.ProjectAfterSave()
            {
                if (null != this.events)
                    this.events.DoProjectAfterSave();
            }

            /// <summary>
            /// ID is a plain integer and only Project is released; the resource and assignment
            /// variants below do the same.
            /// </summary>
            void IProjectApplicationEvents2.ProjectTaskNew(object Project, int ID)
            {
                if (null != this.events)
                    this.events.DoProjectTaskNew(Project, ID);
                Globals.ReleaseComObject(Project);
            }

            void IProjectApplicationEvents2.ProjectResourceNew(object Project, int ID)
            {
                if (null != this.events)
                    this.events.DoProjectResourceNew(Project, ID);
                Globals.ReleaseComObject(Project);
            }

            void IProjectApplicationEvents2.ProjectAssignmentNew(object Project, int ID)
            {
                if (null != this.events)
                    this.events.DoProjectAssignmentNew(Project, ID);
                Globals.ReleaseComObject(Project);
            }

            /// <summary>
            /// The baseline enums and flags pass through unchanged. Only the two object arguments,
            /// Project and Info, are released afterward, Project first.
            /// </summary>
            void IProjectApplicationEvents2.ProjectBeforeSaveBaseline(object Project,
                bool Interim, OBDELIXBaselines bl, OBDELIXSaveBaselineFrom interimCopy, OBDELIXSaveBaselineTo interimInto,
                bool AllTasks, bool RollupToSummaryTasks, bool RollupFromSubtasks, object Info)
            {
                if (null != this.events)
                    this.events.DoProjectBeforeSaveBaseline(Project, Interim, bl, interimCopy, interimInto, AllTasks,
                        RollupToSummaryTasks, RollupFromSubtasks, Info);
                Globals.ReleaseComObject(Project);
                Globals.ReleaseComObject(Info);
            }

            /// <summary>
            /// As with saving a baseline, the enum and flags are forwarded untouched and only
            /// Project and Info are released.
            /// </summary>
            void IProjectApplicationEvents2.ProjectBeforeClearBaseline(object Project,
                bool Interim, OBDELIXBaselines bl, OBDELIXSaveBaselineTo interimFrom, bool AllTasks, object Info)
            {
                if (null != this.events)
                    this.events.DoProjectBeforeClearBaseline(Project, Interim, bl, interimFrom, AllTasks, Info);
                Globals.ReleaseComObject(Project);
                Globals.ReleaseComObject(Info);
            }

            /// <summary>
            /// The handlers with a 2 suffix take an Info object next to the item. Both are released
            /// after the forward, the item first and then Info.
            /// </summary>
            void IProjectApplicationEvents2.ProjectBeforeClose2(object Project, object Info)
            {
                if (null != this.events)
                    this.events.DoProjectBeforeClose2(Project, Info);
                Globals.ReleaseComObject(Project);
                Globals.ReleaseComObject(Info);
            }

            void IProjectApplicationEvents2.ProjectBeforePrint2(object Project, object Info)
            {
                if (null != this.events)
                    this.events.DoProjectBeforePrint2(Project, Info);
                Globals.ReleaseComObject(Project);
                Globals.ReleaseComObject(Info);
            }

            /// <summary>
            /// saveAsUI is a plain flag passed through. Project and Info are released whether or
            /// not an events object handled the call.
            /// </summary>
            void IProjectApplicationEvents2.ProjectBeforeSave2(object Project, bool saveAsUI, object Info)
            {
                if (null != this.events)
                    this.events.DoProjectBeforeSave2(Project, saveAsUI, Info);
                Globals.ReleaseComObject(Project);
                Globals.ReleaseComObject(Info);
            }

            void IProjectApplicationEvents2.ProjectBeforeTaskDelete2(object Task, object Info)
            {
                if (null != this.events)
                    this.events.DoProjectBeforeTaskDelete2(Task, Info);
                Globals.ReleaseComObject(Task);
                Globals.ReleaseComObject(Info);
            }

            void IProjectApplicationEvents2.ProjectBeforeResourceDelete2(object Resource, object Info)
            {
                if (null != this.events)
                    this.events.DoProjectBeforeResourceDelete2(Resource, Info);
                Globals.ReleaseComObject(Resource);
                Globals.ReleaseComObject(Info);
            }

            void IProjectApplicationEvents2.ProjectBeforeAssignmentDelete2(object Assigment, object Info)
            {
                if (null != this.events)
                    this.events.DoProjectBeforeAssignmentDelete2(Assigment, Info);
                Globals.ReleaseComObject(Assigment);
                Globals.ReleaseComObject(Info);
            }

            /// <summary>
            /// NewVal and Field are forwarded but not released here; only Task and Info are
            /// released.
            /// </summary>
            void IProjectApplicationEvents2.ProjectBeforeTaskChange2(object Task, OBDELIXField Field, object NewVal, object Info)
            {
                if (null != this.events)
                    this.events.DoProjectBeforeTaskChange2(Task, Field, NewVal, Info);
                Globals.ReleaseComObject(Task);
                Globals.ReleaseComObject(Info);
            }

            void IProjectApplicationEvents2.ProjectBeforeResourceChange2(object Resource, OBDELIXField Field, object NewVal, object Info)
            {
                if (null != this.events)
                    this.events.DoProjectBeforeResourceChange2(Resource, Field, NewVal, Info);
                Globals.ReleaseComObject(Resource);
                Globals.ReleaseComObject(Info);
            }

            /// <summary>
            /// The parameter name Assigment is used as it stands. Only it and Info are released,
            /// while NewVal is passed through.
            /// </summary>
            void IProjectApplicationEvents2.ProjectBeforeAssignmentChange2(object Assigment, OBDELIXAssignmentField Field, object NewVal, object Info)
            {
                if (null != this.events)
                    this.events.DoProjectBeforeAssignmentChange2(Assigment, Field, NewVal, Info);
                Globals.ReleaseComObject(Assigment);
                Globals.ReleaseComObject(Info);
            }

            /// <summary>
            /// The three before-new handlers take the Project rather than the new item, and release
            /// Project and Info.
            /// </summary>
            void IProjectApplicationEvents2.ProjectBeforeTaskNew2(object Project, object Info)
            {
                if (null != this.events)
                    this.events.DoProjectBeforeTaskNew2(Project, Info);
                Globals.ReleaseComObject(Project);
                Globals.ReleaseComObject(Info);
            }

            void IProjectApplicationEvents2.ProjectBeforeResourceNew2(object Project, object Info)
            {
                if (null != this.events)
                    this.events.DoProjectBeforeResourceNew2(Project, Info);
                Globals.ReleaseComObject(Project);
                Globals.ReleaseComObject(Info);
            }

            void IProjectApplicationEvents2.ProjectBeforeAssignmentNew2(object Project, object Info)
            {
                if (null != this.events)
                    this.events.DoProjectBeforeAssignmentNew2(Project, Info);
                Globals.ReleaseComObject(Project);
                Globals.ReleaseComObject(Info);
            }

            /// <summary>
            /// Closing the application is the one Project event that also notifies the Office tools
            /// sinks, and only when the close has not been cancelled.
            /// </summary>
            void IProjectApplicationEvents2.ApplicationBeforeClose(object Info)
            {
                // The events object runs before Cancel is read, so the value read reflects any
                // change that handler made through Info.
                if (null != this.events)
                    this.events.DoApplicationBeforeClose(Info);
                // The empty catch swallows any exception from reading Cancel, finding the sink or
                // sending Quit, so a failure here does not reach the caller.
                try
                {
                    // Cancel is read by late binding through reflection on the runtime type of
                    // Info, so no typed interface is needed. Convert.ToBoolean turns the returned
                    // object into a bool.
                    bool cancel = Convert.ToBoolean(Info.GetType().InvokeMember("Cancel",
                        System.Reflection.BindingFlags.GetProperty, null, Info, null));
                    if (!cancel)
                    {
                        // FindSink looks up the connection point registered under the Office tools
                        // ID. A null result means nothing is sent.
                        ConnectionPoint cp = this.owner.FindSink(Consts.OBDELIXOfficeToolsID);
                        if (cp != null)
                        {
                            foreach (OBDELIXOfficeToolsSinkClass os in cp)
                            {
                                // Quit is sent with a null argument to each sink the connection
                                // point enumerates.
                                os.DoEvent("Quit", null);
                            }
                        }
                    }
                }
                catch
                {
                }
                finally
                {
                    // Info is released in finally, so it is released whether the Cancel read or
                    // the Quit loop succeeds or throws.
                    Globals.ReleaseComObject(Info);
                }
            }
        }

        /// <summary>
        /// Sink for PowerPoint application events. ClassInterfaceType.None means COM sees only the
        /// interfaces the class implements, so the host calls it through
        /// IPowerPointApplicationEvents. ConnectTo starts delivery and RemoveConnection ends it;
        /// Dispose only releases the connection point reference.
        /// </summary>
        [ClassInterface(ClassInterfaceType.None)]
        public class PowerPointApplicationEvents_SinkHelper : IPowerPointApplicationEvents, IDisposable
        {
            /// <summary>
            /// Connection point found on the host. It is non-null only between a successful
            /// FindConnectionPoint and the next RemoveConnection.
            /// </summary>
            private UCOMIConnectionPoint m_oConnectionPoint;
            /// <summary>
            /// Cookie from Advise. Zero means not connected, and ConnectTo returns false at once
            /// while it is nonzero.
            /// </summary>
            private int m_Cookie;
            private OBDELIXAddinModule owner;
            /// <summary>
            /// Guards Dispose so its release of the connection point happens at most once.
            /// </summary>
            private bool disposed = false;
            /// <summary>
            /// Target for forwarded events. It stays null unless ConnectTo receives an
            /// OBDELIXPowerPointAppEvents, and while it is null the handlers only release their
            /// arguments.
            /// </summary>
            OBDELIXPowerPointAppEvents events = null;

            /// <summary>
            /// The constructor only records the owner. No connection exists until ConnectTo runs,
            /// so no events arrive before then.
            /// </summary>
            public PowerPointApplicationEvents_SinkHelper(OBDELIXAddinModule owner)
            {
                m_oConnectionPoint = null;
                m_Cookie = 0;
                this.owner = owner;
            } //Constructor

            /// <summary>
            /// Finalization runs the same Dispose, which releases the connection point but does not
            /// call Unadvise; only RemoveConnection ends the advise.
            /// </summary>
            ~PowerPointApplicationEvents_SinkHelper()
            {
                Dispose();
            } //Destructor

            public void Dispose()
            {
                if (!disposed)
                {
                    // disposed is set before the release, so a second call, including the one from
                    // the finalizer, skips the release.
                    disposed = true;
                    if (m_oConnectionPoint != null)
                        Globals.ReleaseComObject(m_oConnectionPoint);
                }
                // SuppressFinalize runs on every call, so once Dispose has been called explicitly
                // the finalizer does not run for this object.
                GC.SuppressFinalize(this);
            } //Dispose

            internal OBDELIXAddinModule Owner
            {
                get { return owner; }
            } //Owner

            /// <summary>
            /// Returns true only when Advise produced a positive cookie. For example, a first call
            /// that advises sets m_Cookie to a nonzero value and returns true; a second call then
            /// returns false without touching the host.
            /// </summary>
            internal bool ConnectTo(object app, object events)
            {
                if (m_Cookie != 0)
                    return false;
                // An events argument of another type leaves the field as it was, so the connection
                // can still succeed with nothing to forward to.
                if (events is OBDELIXPowerPointAppEvents)
                    this.events = events as OBDELIXPowerPointAppEvents;
                // This block and RemoveConnection both lock this instance, so their updates to the
                // cookie and the connection point do not interleave.
                lock (this)
                {
                    try
                    {
                        // Event interface ID that FindConnectionPoint uses to choose which event
                        // source on the host to return.
                        Guid IID_EApplication = new Guid("914934C2-5A91-11CF-8700-00AA0060263B");
                        // The cast throws if app does not support connection points, and the catch
                        // below turns that into a false return.
                        UCOMIConnectionPointContainer cpc = (UCOMIConnectionPointContainer)app;
                        cpc.FindConnectionPoint(ref IID_EApplication, out m_oConnectionPoint);
                        // Advise hands this object to the host as the sink and writes the cookie.
                        // If no connection point was found, the cookie stays 0 and the method
                        // returns false.
                        if (m_oConnectionPoint != null)
                            m_oConnectionPoint.Advise(this, out m_Cookie);
                        cpc = null;
                    }
                    catch { return false; }
                }
                return (m_Cookie > 0);
            } //ConnectTo

            /// <summary>
            /// Ends the advise and releases the connection point, swallowing any exception. The
            /// finally always resets both fields, so ConnectTo can run again and Dispose will not
            /// release the same reference a second time.
            /// </summary>
            internal void RemoveConnection()
            {
                lock (this)
                {
                    try
                    {
                        // With no cookie or no connection point there is nothing to unadvise, and
                        // the finally still clears both fields.
                        if ((m_Cookie != 0) && (m_oConnectionPoint != null))
                        {
                            m_oConnectionPoint.Unadvise(m_Cookie);
                            Globals.ReleaseComObject(m_oConnectionPoint);
                        }
                    }
                    catch { }
                    finally
                    {
                        m_Cookie = 0;
                        m_oConnectionPoint = null;
                    }
                }
            } //RemoveConnection

            /// <summary>
            /// Every PowerPoint handler forwards when events is set, releases its object arguments,
            /// and returns 0 whatever the forwarded handler did.
            /// </summary>
            int IPowerPointApplicationEvents.WindowSelectionChange(object pSel)
            {
                if (null != this.events)
                    this.events.DoWindowSelectionChange(pSel);
                Globals.ReleaseComObject(pSel);
                return 0;
            }

            /// <summary>
            /// cancel is passed by reference, so a value set by the forwarded handler travels back
            /// to the host through this call.
            /// </summary>
            int IPowerPointApplicationEvents.WindowBeforeRightClick(object pSel, ref bool cancel)
            {
                if (null != this.events)
                    this.events.DoWindowBeforeRightClick(pSel, ref cancel);
                Globals.ReleaseComObject(pSel);
                return 0;
            }

            /// <summary>
            /// Same cancel handling as the right-click handler; only the selection object is
            /// released.
            /// </summary>
            int IPowerPointApplicationEvents.WindowBeforeDoubleClick(object pSel, ref bool cancel)
            {
                if (null != this.events)
                    this.events.DoWindowBeforeDoubleClick(pSel, ref cancel);
                Globals.ReleaseComObject(pSel);
                return 0;
            }

            /// <summary>
            /// The presentation handlers below each take one presentation and release it after the
            /// forward.
            /// </summary>
            int IPowerPointApplicationEvents.PresentationClose(object Pres)
            {
                if (null != this.events)
                    this.events.DoPresentationClose(Pres);
                Globals.ReleaseComObject(Pres);
                return 0;
            }

            int IPowerPointApplicationEvents.PresentationSave(object Pres)
            {
                if (null != this.events)
                    this.events.DoPresentationSave(Pres);
                Globals.ReleaseComObject(Pres);
                return 0;
            }

            int IPowerPointApplicationEvents.PresentationOpen(object Pres)
            {
                if (null != this.events)
                    this.events.DoPresentationOpen(Pres);
                Globals.ReleaseComObject(Pres);
                return 0;
            }

            int IPowerPointApplicationEvents.NewPresentation(object Pres)
            {
                if (null != this.events)
                    this.events.DoNewPresentation(Pres);
                Globals.ReleaseComObject(Pres);
                return 0;
            }

            int IPowerPointApplicationEvents.PresentationNewSlide(object Sld)
            {
                if (null != this.events)
                    this.events.DoPresentationNewSlide(Sld);
                Globals.ReleaseComObject(Sld);
                return 0;
            }

            /// <summary>
            /// Both the presentation and the window are released, presentation first; the
            /// deactivate handler does the same.
            /// </summary>
            int IPowerPointApplicationEvents.WindowActivate(object Pres, object Wn)
            {
                if (null != this.events)
                    this.events.DoWindowActivate(Pres, Wn);
                Globals.ReleaseComObject(Pres);
                Globals.ReleaseComObject(Wn);
                return 0;
            }

            int IPowerPointApplicationEvents.WindowDeactivate(object Pres, object Wn)
            {
                if (null != this.events)
                    this.events.DoWindowDeactivate(Pres, Wn);
                Globals.ReleaseComObject(Pres);
                Globals.ReleaseComObject(Wn);
                return 0;
            }

            /// <summary>
            /// The slide show handlers that take a window release only that window.
            /// </summary>
            int IPowerPointApplicationEvents.SlideShowBegin(object Wn)
            {
                if (null != this.events)
                    this.events.DoSlideShowBegin(Wn);
                Globals.ReleaseComObject(Wn);
                return 0;
            }

            int IPowerPointApplicationEvents.SlideShowNextBuild(object Wn)
            {
                if (null != this.events)
                    this.events.DoSlideShowNextBuild(Wn);
                Globals.ReleaseComObject(Wn);
                return 0;
            }

            int IPowerPointApplicationEvents.SlideShowNextSlide(object Wn)
            {
                if (null != this.events)
                    this.events.DoSlideShowNextSlide(Wn);
                Globals.ReleaseComObject(Wn);
                return 0;
            }

            int IPowerPointApplicationEvents.SlideShowEnd(object Pres)
            {
                if (null != this.events)
                    this.events.DoSlideShowEnd(Pres);
                Globals.ReleaseComObject(Pres);
                return 0;
            }

            int IPowerPointApplicationEvents.PresentationPrint(object Pres)
            {
                if (null != this.events)
                    this.events.DoPresentationPrint(Pres);
                Globals.ReleaseComObject(Pres);
                return 0;
            }

            /// <summary>
            /// SldRange is released after the forward, the same as in the color scheme handler that
            /// follows.
            /// </summary>
            int IPowerPointApplicationEvents.SlideSelectionChanged(object SldRange)
            {
                if (null != this.events)
                    this.events.DoSlideSelectionChanged(SldRange);
                Globals.ReleaseComObject(SldRange);
                return 0;
            }

            int IPowerPointApplicationEvents.ColorSchemeChanged(object SldRange)
            {
                if (null != this.events)
                    this.events.DoColorSchemeChanged(SldRange);
                Globals.ReleaseComObject(SldRange);
                return 0;
            }

            /// <summary>
            /// As in the click handlers, the cancel flag comes back out by reference from the
            /// forwarded handler.
            /// </summary>
            int IPowerPointApplicationEvents.PresentationBeforeSave(object Pres, ref bool cancel)
            {
                if (null != this.events)
                    this.events.DoPresentationBeforeSave(Pres, ref cancel);
                Globals.ReleaseComObject(Pres);
                return 0;
            }

            /// <summary>
            /// Only Wn is released; nEffect is forwarded and left as it is.
            /// </summary>
            int IPowerPointApplicationEvents.SlideShowNextClick(object Wn, object nEffect)
            {
                if (null != this.events)
                    this.events.DoSlideShowNextClick(Wn, nEffect);
                Globals.ReleaseComObject(Wn);
                return 0;
            }

            int IPowerPointApplicationEvents.AfterNewPresentation(object Pres)
            {
                if (null != this.events)
                    this.events.DoAfterNewPresentation(Pres);
                Globals.ReleaseComObject(Pres);
                return 0;
            }

            int IPowerPointApplicationEvents.AfterPresentationOpen(object Pres)
            {
                if (null != this.events)
                    this.events.DoAfterPresentationOpen(Pres);
                Globals.ReleaseComObject(Pres);
                return 0;
            }

            /// <summary>
            /// SyncEventType is forwarded, but only Pres is released.
            /// </summary>
            int IPowerPointApplicationEvents.PresentationSync(object Pres, object SyncEventType)
            {
                if (null != this.events)
                    this.events.DoPresentationSync(Pres, SyncEventType);
                Globals.ReleaseComObject(Pres);
                return 0;
            }

            /// <summary>
            /// The next and previous handlers each release only the slide show window.
            /// </summary>
            int IPowerPointApplicationEvents.SlideShowOnNext(object Wn)
            {
                if (null != this.events)
                    this.events.DoSlideShowOnNext(Wn);
                Globals.ReleaseComObject(Wn);
                return 0;
            }

            int IPowerPointApplicationEvents.SlideShowOnPrevious(object Wn)
            {
                if (null != this.events)
                    this.events.DoSlideShowOnPrevious(Wn);
                Globals.ReleaseComObject(Wn);
                return 0;
            }
        }

        [ClassInterface(ClassInterfaceType.None)]
        public partial class VisioApplicationEvents_SinkHelper : IVisioApplicationEvents, IDisposable
        {
            /// <summary>
            /// The Visio sink mirrors the PowerPoint one: the same connection fields and the same
            /// Dispose, ConnectTo and RemoveConnection rules, with a different event interface ID
            /// and handlers that return void.
            /// </summary>
            private UCOMIConnectionPoint m_oConnectionPoint;
            private int m_Cookie;
            private OBDELIXAddinModule owner;
            private bool disposed = false;
            /// <summary>
            /// Stays null unless ConnectTo receives an OBDELIXVisioAppEvents. While it is null,
            /// each handler only releases its arguments.
            /// </summary>
            OBDELIXVisioAppEvents events = null;

            /// <summary>
            /// Only records the owner; events start arriving after a successful ConnectTo.
            /// </summary>
            public VisioApplicationEvents_SinkHelper(OBDELIXAddinModule owner)
            {
                m_oConnectionPoint = null;
                m_Cookie = 0;
                this.owner = owner;
            } //Constructor

            /// <summary>
            /// As in the PowerPoint sink, finalization releases the connection point through
            /// Dispose without unadvising.
            /// </summary>
            ~VisioApplicationEvents_SinkHelper()
            {
                Dispose();
            } //Destructor

            /// <summary>
            /// Releases the connection point at most once. RemoveConnection nulls the field first,
            /// so calling Dispose after it releases nothing.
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
            } //Dispose

            internal OBDELIXAddinModule Owner
            {
                get { return owner; }
            } //Owner

            /// <summary>
            /// Returns false at once if already advised. Otherwise it returns true only when Advise
            /// gives a positive cookie, and any exception from the cast, the lookup or Advise also
            /// yields false.
            /// </summary>
            internal bool ConnectTo(object app, object events)
            {
                if (m_Cookie != 0)
                    return false;
                if (events is OBDELIXVisioAppEvents)
                    this.events = events as OBDELIXVisioAppEvents;
                lock (this)
                {
                    try
                    {
                        // Event interface ID passed to FindConnectionPoint. It differs from the
                        // PowerPoint one, so each helper subscribes to its own host's event
                        // interface.
                        Guid IID_EApplication = new Guid("000D0B00-0000-0000-C000-000000000046");
                        UCOMIConnectionPointContainer cpc = (UCOMIConnectionPointContainer)app;
                        cpc.FindConnectionPoint(ref IID_EApplication, out m_oConnectionPoint);
                        if (m_oConnectionPoint != null)
                            m_oConnectionPoint.Advise(this, out m_Cookie);
                        cpc = null;
                    }
                    catch { return false; }
                }
                return (m_Cookie > 0);
            } //ConnectTo

            /// <summary>
            /// Unadvises and releases under the lock, swallows failures, and always resets the
            /// cookie and connection point in finally.
            /// </summary>
            internal void RemoveConnection()
            {
                lock (this)
                {
                    try
                    {
                        if ((m_Cookie != 0) && (m_oConnectionPoint != null))
                        {
                            m_oConnectionPoint.Unadvise(m_Cookie);
                            Globals.ReleaseComObject(m_oConnectionPoint);
                        }
                    }
                    catch { }
                    finally
                    {
                        m_Cookie = 0;
                        m_oConnectionPoint = null;
                    }
                }
            } //RemoveConnection

            /// <summary>
            /// Every Visio handler forwards to the events object when one is set and then releases
            /// its object argument.
            /// </summary>
            void IVisioApplicationEvents.AppActivated(object App)
            {
                if (null != this.events)
                    this.events.DoAppActivated(App);
                Globals.ReleaseComObject(App);
            }

            void IVisioApplicationEvents.AppDeactivated(object App)
            {
                if (null != this.events)
                    this.events.DoAppDeactivated(App);
                Globals.ReleaseComObject(App);
            }

            void IVisioApplicationEvents.AppObjActivated(object App)
            {
                if (null != this.events)
                    this.events.DoAppObjActivated(App);
                Globals.ReleaseComObject(App);
            }

            void IVisioApplicationEvents.AppObjDeactivated(object App)
            {
                if (null != this.events)
                    this.events.DoAppObjDeactivated(App);
                Globals.ReleaseComObject(App);
            }

            /// <summary>
            /// Quit runs in a different order from the Project close: the Office tools sinks are
            /// told to quit first, then the events object runs, and there is no cancel check.
            /// </summary>
            void IVisioApplicationEvents.BeforeQuit(object App)
            {
                // The try has no catch, so an exception from FindSink, a sink or the forwarded
                // handler reaches the caller, while finally still releases App.
                try
                {
                    ConnectionPoint cp = this.owner.FindSink(Consts.OBDELIXOfficeToolsID);
                    if (cp != null)
                    {
                        foreach (OBDELIXOfficeToolsSinkClass os in cp)
                        {
                            os.DoEvent("Quit", null);
                        }
                    }
                    if (null != this.events)
                        this.events.DoBeforeQuit(App);
                }
                finally
                {
                    Globals.ReleaseComObject(App);
                }
            }

            void IVisioApplicationEvents.BeforeModal(object App)
            {
                if (null != this.events)
                    this.events.DoBeforeModal(App);
                Globals.ReleaseComObject(App);
            }

            void IVisioApplicationEvents.AfterModal(object App)
            {
                if (null != this.events)
                    this.events.DoAfterModal(App);
                Globals.ReleaseComObject(App);
            }

            /// <summary>
            /// The window handlers below each release only the window passed in.
            /// </summary>
            void IVisioApplicationEvents.WindowOpened(object Window)
            {
                if (null != this.events)
                    this.events.DoWindowOpened(Window);
                Globals.ReleaseComObject(Window);
            }

            void IVisioApplicationEvents.SelectionChanged(object Window)
            {
                if (null != this.events)
                    this.events.DoSelectionChanged(Window);
                Globals.ReleaseComObject(Window);
            }

            void IVisioApplicationEvents.BeforeWindowClosed(object Window)
            {
                if (null != this.events)
                    this.events.DoBeforeWindowClosed(Window);
                Globals.ReleaseComObject(Window);
            }

            void IVisioApplicationEvents.WindowActivated(object Window)
            {
                if (null != this.events)
                    this.events.DoWindowActivated(Window);
                Globals.ReleaseComObject(Window);
            }

            void IVisioApplicationEvents.BeforeWindowSelDelete(object Window)
            {
                if (null != this.events)
                    this.events.DoBeforeWindowSelDelete(Window);
                Globals.ReleaseComObject(Window);
            }

            void IVisioApplicationEvents.BeforeWindowPageTurn(object Window)
            {
                if (null != this.events)
                    this.events.DoBeforeWindowPageTurn(Window);
                Globals.ReleaseComObject(Window);
            }

            void IVisioApplicationEvents.WindowTurnedToPage(object Window)
            {
                if (null != this.events)
                    this.events.DoWindowTurnedToPage(Window);
                Globals.ReleaseComObject(Window);
            }

            /// <summary>
            /// The document handlers each release the single document argument after forwarding.
            /// </summary>
            void IVisioApplicationEvents.DocumentOpened(object Doc)
            {
                if (null != this.events)
                    this.events.DoDocumentOpened(Doc);
                Globals.ReleaseComObject(Doc);
            }

            void IVisioApplicationEvents.DocumentCreated(object Doc)
            {
                if (null != this.events)
                    this.events.DoDocumentCreated(Doc);
                Globals.ReleaseComObject(Doc);
            }

            void IVisioApplicationEvents.DocumentSaved(object Doc)
            {
                if (null != this.events)
                    this.events.DoDocumentSaved(Doc);
                Globals.ReleaseComObject(Doc);
            }

            void IVisioApplicationEvents.DocumentSavedAs(object Doc)
            {
                if (null != this.events)
                    this.events.DoDocumentSavedAs(Doc);
                Globals.ReleaseComObject(Doc);
            }

            void IVisioApplicationEvents.DocumentChanged(object Doc)
            {
                if (null != this.events)
                    this.events.DoDocumentChanged(Doc);
                Globals.ReleaseComObject(Doc);
            }

            void IVisioApplicationEvents.BeforeDocumentClose(object Doc)
            {
                if (null != this.events)
                    this.events.DoBeforeDocumentClose(Doc);
                Globals.ReleaseComObject(Doc);
            }

            /// <summary>
            /// Style, master, page and shape handlers all release just their one object after the
            /// forward.
            /// </summary>
            void IVisioApplicationEvents.StyleAdded(object Style)
            {
                if (null != this.events)
                    this.events.DoStyleAdded(Style);
                Globals.ReleaseComObject(Style);
            }

            void IVisioApplicationEvents.StyleChanged(object Style)
            {
                if (null != this.events)
                    this.events.DoStyleChanged(Style);
                Globals.ReleaseComObject(Style);
            }

            void IVisioApplicationEvents.BeforeStyleDelete(object Style)
            {
                if (null != this.events)
                    this.events.DoBeforeStyleDelete(Style);
                Globals.ReleaseComObject(Style);
            }

            void IVisioApplicationEvents.MasterAdded(object Master)
            {
                if (null != this.events)
                    this.events.DoMasterAdded(Master);
                Globals.ReleaseComObject(Master);
            }

            void IVisioApplicationEvents.MasterChanged(object Master)
            {
                if (null != this.events)
                    this.events.DoMasterChanged(Master);
                Globals.ReleaseComObject(Master);
            }

            void IVisioApplicationEvents.BeforeMasterDelete(object Master)
            {
                if (null != this.events)
                    this.events.DoBeforeMasterDelete(Master);
                Globals.ReleaseComObject(Master);
            }

            void IVisioApplicationEvents.PageAdded(object Page)
            {
                if (null != this.events)
                    this.events.DoPageAdded(Page);
                Globals.ReleaseComObject(Page);
            }

            void IVisioApplicationEvents.PageChanged(object Page)
            {
                if (null != this.events)
                    this.events.DoPageChanged(Page);
                Globals.ReleaseComObject(Page);
            }

            void IVisioApplicationEvents.BeforePageDelete(object Page)
            {
                if (null != this.events)
                    this.events.DoBeforePageDelete(Page);
                Globals.ReleaseComObject(Page);
            }

            void IVisioApplicationEvents.ShapeAdded(object Shape)
            {
                if (null != this.events)
                    this.events.DoShapeAdded(Shape);
                Globals.ReleaseComObject(Shape);
            }

            void IVisioApplicationEvents.BeforeSelectionDelete(object selection)
            {
                if (null != this.events)
                    this.events.DoBeforeSelectionDelete(selection);
                Globals.ReleaseComObject(selection);
            }

            void IVisioApplicationEvents.ShapeChanged(object Shape)
            {
                if (null != this.events)
                    this.events.DoShapeChanged(Shape);
                Globals.ReleaseComObject(Shape);
            }

            void IVisioApplicationEvents.SelectionAdded(object selection)
            {
                if (null != this.events)
                    this.events.DoSelectionAdded(selection);
                Globals.ReleaseComObject(selection);
            }

            void IVisioApplicationEvents.BeforeShapeDelete(object Shape)
            {
                if (null != this.events)
                    this.events.DoBeforeShapeDelete(Shape);
                Globals.ReleaseComObject(Shape);
            }

            void IVisioApplicationEvents.TextChanged(object Shape)
            {
                if (null != this.events)
                    this.events.DoTextChanged(Shape);
                Globals.ReleaseComObject(Shape);
            }

            /// <summary>
            /// CellChanged and FormulaChanged both receive a cell and release it once the handler
            /// returns.
            /// </summary>
            void IVisioApplicationEvents.CellChanged(object Cell)
            {
                if (null != this.events)
                    this.events.DoCellChanged(Cell);
                Globals.ReleaseComObject(Cell);
            }

            /// <summary>
            /// SequenceNum and ContextString are plain values passed through; only App is released.
            /// </summary>
            void IVisioApplicationEvents.MarkerEvent(object App, long SequenceNum, string ContextString)
            {
                if (null != this.events)
                    this.events.DoMarkerEvent(App, SequenceNum, ContextString);
                Globals.ReleaseComObject(App);
            }

            void IVisioApplicationEvents.NoEventsPending(object App)
            {
                if (null != this.events)
                    this.events.DoNoEventsPending(App);
                Globals.ReleaseComObject(App);
            }

            /// <summary>
            /// The idle and flush-scope handlers receive the application object and release it
            /// after the forward.
            /// </summary>
            void IVisioApplicationEvents.VisioIsIdle(object App)
            {
                if (null != this.events)
                    this.events.DoVisioIsIdle(App);
                Globals.ReleaseComObject(App);
            }

            void IVisioApplicationEvents.MustFlushScopeBeginning(object App)
            {
                if (null != this.events)
                    this.events.DoMustFlushScopeBeginning(App);
                Globals.ReleaseComObject(App);
            }

            void IVisioApplicationEvents.MustFlushScopeEnded(object App)
            {
                if (null != this.events)
                    this.events.DoMustFlushScopeEnded(App);
                Globals.ReleaseComObject(App);
            }

            /// <summary>
            /// The mode and before-save handlers receive a document and release only that document.
            /// </summary>
            void IVisioApplicationEvents.RunModeEntered(object Doc)
            {
                if (null != this.events)
                    this.events.DoRunModeEntered(Doc);
                Globals.ReleaseComObject(Doc);
            }

            void IVisioApplicationEvents.DesignModeEntered(object Doc)
            {
                if (null != this.events)
                    this.events.DoDesignModeEntered(Doc);
                Globals.ReleaseComObject(Doc);
            }

            void IVisioApplicationEvents.BeforeDocumentSave(object Doc)
            {
                if (null != this.events)
                    this.events.DoBeforeDocumentSave(Doc);
                Globals.ReleaseComObject(Doc);
            }

            void IVisioApplicationEvents.BeforeDocumentSaveAs(object Doc)
            {
                if (null != this.events)
                    this.events.DoBeforeDocumentSaveAs(Doc);
                Globals.ReleaseComObject(Doc);
            }

            void IVisioApplicationEvents.FormulaChanged(object Cell)
            {
                if (null != this.events)
                    this.events.DoFormulaChanged(Cell);
                Globals.ReleaseComObject(Cell);
            }

            /// <summary>
            /// Connection add and delete both pass the connects object and release it afterward.
            /// </summary>
            void IVisioApplicationEvents.ConnectionsAdded(object Connects)
            {
                if (null != this.events)
                    this.events.DoConnectionsAdded(Connects);
                Globals.ReleaseComObject(Connects);
            }

            void IVisioApplicationEvents.ConnectionsDeleted(object Connects)
            {
                if (null != this.events)
                    this.events.DoConnectionsDeleted(Connects);
                Globals.ReleaseComObject(Connects);
            }

            /// <summary>
            /// The scope ID and description pass straight through. EnterScope and ExitScope each
            /// release only App.
            /// </summary>
            void IVisioApplicationEvents.EnterScope(object App, long nScopeID, string bstrDescription)
            {
                if (null != this.events)
                    this.events.DoEnterScope(App, nScopeID, bstrDescription);
                Globals.ReleaseComObject(App);
            }

            void IVisioApplicationEvents.ExitScope(object App, long nScopeID, string bstrDescription, bool bErrOrCancelled)
            {
                if (null != this.events)
                    this.events.DoExitScope(App, nScopeID, bstrDescription, bErrOrCancelled);
                Globals.ReleaseComObject(App);
            }

            /// <summary>
            /// lpboolRet is passed by reference, so the answer set by the forwarded handler returns
            /// to the host. The other QueryCancel handlers below work the same way.
            /// </summary>
            void IVisioApplicationEvents.QueryCancelQuit(object App, ref bool lpboolRet)
            {
                if (null != this.events)
                    this.events.DoQueryCancelQuit(App, ref lpboolRet);
                Globals.ReleaseComObject(App);
            }

            /// <summary>
            /// The canceled notifications carry no flag and only release their object after
            /// forwarding.
            /// </summary>
            void IVisioApplicationEvents.QuitCanceled(object App)
            {
                if (null != this.events)
                    this.events.DoQuitCanceled(App);
                Globals.ReleaseComObject(App);
            }

            void IVisioApplicationEvents.WindowChanged(object Window)
            {
                if (null != this.events)
                    this.events.DoWindowChanged(Window);
                Globals.ReleaseComObject(Window);
            }

            void IVisioApplicationEvents.ViewChanged(object Window)
            {
                if (null != this.events)
                    this.events.DoViewChanged(Window);
                Globals.ReleaseComObject(Window);
            }

            /// <summary>
            /// As with QueryCancelQuit, the window close answer flows back through lpboolRet before
            /// Window is released.
            /// </summary>
            void IVisioApplicationEvents.QueryCancelWindowClose(object Window, ref bool lpboolRet)
            {
                if (null != this.events)
                    this.events.DoQueryCancelWindowClose(Window, ref lpboolRet);
                Globals.ReleaseComObject(Window);
            }

            void IVisioApplicationEvents.WindowCloseCanceled(object Window)
            {
                if (null != this.events)
                    this.events.DoWindowCloseCanceled(Window);
                Globals.ReleaseComObject(Window);
            }

            void IVisioApplicationEvents.QueryCancelDocumentClose(object Doc, ref bool lpboolRet)
            {
                if (null != this.events)
                    this.events.DoQueryCancelDocumentClose(Doc, ref lpboolRet);
                Globals.ReleaseComObject(Doc);
            }

            void IVisioApplicationEvents.DocumentCloseCanceled(object Doc)
            {
                if (null != this.events)
                    this.events.DoDocumentCloseCanceled(Doc);
                Globals.ReleaseComObject(Doc);
            }

            void IVisioApplicationEvents.QueryCancelStyleDelete(object Style, ref bool lpboolRet)
            {
                if (null != this.events)
                    this.events.DoQueryCancelStyleDelete(Style, ref lpboolRet);
                Globals.ReleaseComObject(Style);
            }

            void IVisioApplicationEvents.StyleDeleteCanceled(object Style)
            {
                if (null != this.events)
                    this.events.DoStyleDeleteCanceled(Style);
                Globals.ReleaseComObject(Style);
            }

            /// <summary>
            /// The master delete query ends the handlers; Master is released after the forwarded
            /// handler has set lpboolRet.
            /// </summary>
            void IVisioApplicationEvents.QueryCancelMasterDelete(object Master, ref bool lpboolRet)
            {
                if (null != this.events)
                    this.events.DoQueryCancelMasterDelete(Master, ref lpboolRet);
                Globals.ReleaseComObject(Master);
            }
        }
    }
}
