/*
 * Receives COM connection-point events from several host applications and forwards each one to the
 * add-in events component held in the events field, when one was supplied. Each of the four sink
 * classes that declare ConnectTo follows the same cycle: it is built with the owning add-in
 * module, ConnectTo finds the host's connection point and Advises the sink, and RemoveConnection
 * Unadvises it. Dispose and the finalizer release whatever connection point is still held.
 * m_Cookie is the shared state that marks a live subscription: a non-zero value blocks a second
 * ConnectTo, and RemoveConnection resets it to zero. Most handlers pass their COM object arguments
 * to Globals.ReleaseComObject after forwarding, and the Quit handlers notify the owner's
 * OfficeTools sinks before the events component.
 */
using System ;
using System.ComponentModel;
using System.Reflection;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	public partial class OBDELIXAddinModule
	{
    public partial class VisioApplicationEvents_SinkHelper : IVisioApplicationEvents, IDisposable
    {
        /// <summary>
        /// The event is forwarded only when an events component is attached. The argument goes to
        /// Globals.ReleaseComObject whether or not a handler ran, so a handler should keep no
        /// reference to the master object past this call.
        /// </summary>
        void IVisioApplicationEvents.MasterDeleteCanceled(object master)
        {
            if (events != null)
                events.DoMasterDeleteCanceled(master);
            Globals.ReleaseComObject(master);
        }
        /// <summary>
        /// lpboolRet is passed by reference, so whatever DoQueryCancelPageDelete stores there is
        /// what the host reads back on return. With no events component attached, the value stays
        /// as the host passed it in.
        /// </summary>
        void IVisioApplicationEvents.QueryCancelPageDelete(object page, ref bool lpboolRet)
        {
            if (events != null)
                events.DoQueryCancelPageDelete(page, ref lpboolRet);
            Globals.ReleaseComObject(page);
        }
        void IVisioApplicationEvents.PageDeleteCanceled(object page)
        {
            if (events != null)
                events.DoPageDeleteCanceled(page);
            Globals.ReleaseComObject(page);
        }
        void IVisioApplicationEvents.ShapeParentChanged(object shape)
        {
            if (events != null)
                events.DoShapeParentChanged(shape);
            Globals.ReleaseComObject(shape);
        }
        void IVisioApplicationEvents.BeforeShapeTextEdit(object shape)
        {
            if (events != null)
                events.DoBeforeShapeTextEdit(shape);
            Globals.ReleaseComObject(shape);
        }
        void IVisioApplicationEvents.ShapeExitedTextEdit(object shape)
        {
            if (events != null)
                events.DoShapeExitedTextEdit(shape);
            Globals.ReleaseComObject(shape);
        }
        /// <summary>
        /// As with the page query, a value that DoQueryCancelSelectionDelete sets on lpboolRet
        /// travels back to the host. The selection is handed to Globals.ReleaseComObject afterwards
        /// either way.
        /// </summary>
        void IVisioApplicationEvents.QueryCancelSelectionDelete(object selection, ref bool lpboolRet)
        {
            if (events != null)
                events.DoQueryCancelSelectionDelete(selection, ref lpboolRet);
            Globals.ReleaseComObject(selection);
        }
        void IVisioApplicationEvents.SelectionDeleteCanceled(object selection)
        {
            if (events != null)
                events.DoSelectionDeleteCanceled(selection);
            Globals.ReleaseComObject(selection);
        }
        void IVisioApplicationEvents.QueryCancelUngroup(object selection, ref bool lpboolRet)
        {
            if (events != null)
                events.DoQueryCancelUngroup(selection, ref lpboolRet);
            Globals.ReleaseComObject(selection);
        }
        void IVisioApplicationEvents.UngroupCanceled(object selection)
        {
            if (events != null)
                events.DoUngroupCanceled(selection);
            Globals.ReleaseComObject(selection);
        }
        void IVisioApplicationEvents.QueryCancelConvertToGroup(object selection, ref bool lpboolRet)
        {
            if (events != null)
                events.DoQueryCancelConvertToGroup(selection, ref lpboolRet);
            Globals.ReleaseComObject(selection);
        }
        void IVisioApplicationEvents.ConvertToGroupCanceled(object selection)
        {
            if (events != null)
                events.DoConvertToGroupCanceled(selection);
            Globals.ReleaseComObject(selection);
        }
        /// <summary>
        /// The application object arrives as an ordinary event argument here. Like any other
        /// argument, it goes to Globals.ReleaseComObject once the handler has had its chance to set
        /// lpboolRet.
        /// </summary>
        void IVisioApplicationEvents.QueryCancelSuspend(object app, ref bool lpboolRet)
        {
            if (events != null)
                events.DoQueryCancelSuspend(app, ref lpboolRet);
            Globals.ReleaseComObject(app);
        }
        void IVisioApplicationEvents.SuspendCanceled(object app)
        {
            if (events != null)
                events.DoSuspendCanceled(app);
            Globals.ReleaseComObject(app);
        }
        void IVisioApplicationEvents.BeforeSuspend(object app)
        {
            if (events != null)
                events.DoBeforeSuspend(app);
            Globals.ReleaseComObject(app);
        }
        void IVisioApplicationEvents.AfterResume(object app)
        {
            if (events != null)
                events.DoAfterResume(app);
            Globals.ReleaseComObject(app);
        }
        /// <summary>
        /// The message object is forwarded with lpboolRet by reference and then passed to
        /// Globals.ReleaseComObject. The handler's answer to the host is whatever it leaves in
        /// lpboolRet.
        /// </summary>
        void IVisioApplicationEvents.OnKeystrokeMessageForAddon(object msg, ref bool lpboolRet)
        {
            if (events != null)
                events.DoOnKeystrokeMessageForAddon(msg, ref lpboolRet);
            Globals.ReleaseComObject(msg);
        }
    }
    #region MapPointApplicationEvents_SinkHelper
    /// <summary>
    /// ClassInterfaceType.None stops a class interface from being generated, so COM callers reach
    /// the event methods only through the explicitly implemented event interface.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class MapPointApplicationEvents_SinkHelper : IMapPointApplicationEvents, IDisposable 
    {
        /// <summary>
        /// Set by FindConnectionPoint in ConnectTo. It is null before that, and RemoveConnection
        /// clears it again in its finally block.
        /// </summary>
        private UCOMIConnectionPoint m_oConnectionPoint;
        /// <summary>
        /// Advise cookie. Zero means no subscription, and any non-zero value makes ConnectTo refuse
        /// to connect again until RemoveConnection resets it.
        /// </summary>
        private int m_Cookie;
        /// <summary>
        /// Guards Dispose so the connection point is released at most once, even when an explicit
        /// call and the finalizer both run.
        /// </summary>
        bool disposed = false;
        /// <summary>
        /// Optional target for forwarded events. It stays null unless ConnectTo receives an object
        /// of the matching type, and while it is null every handler skips forwarding.
        /// </summary>
        private OBDELIXMapPointAppEvents events = null;
        /// <summary>
        /// Owning add-in module. Quit uses it to look up the OfficeTools sinks.
        /// </summary>
        OBDELIXAddinModule owner;
        public MapPointApplicationEvents_SinkHelper(OBDELIXAddinModule owner)
        {
            m_oConnectionPoint = null;
            m_Cookie = 0;
            this.owner = owner;
        }

        ~MapPointApplicationEvents_SinkHelper() { Dispose(); }
        /// <summary>
        /// Dispose releases the connection point without calling Unadvise; ending the subscription
        /// is done by RemoveConnection.
        /// </summary>
        public void Dispose()
        {
            if (!disposed)
            {
                disposed = true;
                if (m_oConnectionPoint != null)
                    Globals.ReleaseComObject(m_oConnectionPoint);
            }
            // This runs on every Dispose call, so after an explicit Dispose the finalizer does not
            // run.
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Returns true only when Advise hands back a positive cookie. Example: a first call whose
        /// Advise yields cookie 7 stores 7 and returns true; a second call sees m_Cookie = 7 and
        /// returns false at once, without touching the host.
        /// </summary>
        internal bool ConnectTo(object app, object events)
        {
            if (m_Cookie != 0)
                return false;
            // The argument is stored only when it is the matching events type. Anything else,
            // including null, leaves the field unchanged.
            if (events is OBDELIXMapPointAppEvents)
                this.events = events as OBDELIXMapPointAppEvents;
            // Locking the sink instance keeps this block and RemoveConnection from running at the
            // same time on the same object.
            lock(this)
            {
				try
				{
					// Interface ID used to look up the connection point in the host's container.
					Guid IID_ApplicationEvents = new Guid("91848759-5033-4956-8E9C-B840F11C6045");
					// The cast throws if the host object is not a connection point container. The
					// catch below turns that, and any exception from FindConnectionPoint or
					// Advise, into a false result.
					UCOMIConnectionPointContainer c = (UCOMIConnectionPointContainer) app;
					c.FindConnectionPoint(ref IID_ApplicationEvents, out m_oConnectionPoint);
					// If no connection point comes back, Advise is skipped, m_Cookie stays 0 and
					// the method returns false.
					if (m_oConnectionPoint != null)
						m_oConnectionPoint.Advise(this, out m_Cookie);
					c = null;
				}
				catch
				{return false;}
				// The result depends on the cookie, so an Advise that completes but yields 0 still
				// counts as failure.
				return m_Cookie > 0;
            }
        }

        /// <summary>
        /// Unadvises and releases only when both a cookie and a connection point are held. Any
        /// exception is swallowed, and the finally block zeroes both fields in every case so a
        /// later ConnectTo passes its cookie guard again. A second call finds m_Cookie at 0 and
        /// only clears the fields again.
        /// </summary>
        internal void RemoveConnection()
        {
            lock(this)
            {
                try 
                {
                    if((m_Cookie != 0) && (m_oConnectionPoint != null)) 
                    {
                        m_oConnectionPoint.Unadvise(m_Cookie);
                        Globals.ReleaseComObject(m_oConnectionPoint);
                    }
                }
                catch {}
                finally 
                {
                    m_Cookie = 0;
                    m_oConnectionPoint = null;
                }
            }
        }

        /// <summary>
        /// Events with no COM object arguments are forwarded as they are, and nothing is released
        /// afterwards.
        /// </summary>
        void IMapPointApplicationEvents.New()
        {
            if (events != null)
                events.DoNew();
        }
        void IMapPointApplicationEvents.Open()
        {
            if (events != null)
                events.DoOpen();
        }
        /// <summary>
        /// Every OfficeTools sink found on the owner gets a "Quit" DoEvent before the events
        /// component sees DoQuit. The foreach casts each item FindSink returns to
        /// OBDELIXOfficeToolsSinkClass, so an item of another type throws InvalidCastException; a
        /// null result skips the loop.
        /// </summary>
        void IMapPointApplicationEvents.Quit()
        {
            var sinks = owner.FindSink(Consts.OBDELIXOfficeToolsID);
            if (sinks != null) foreach (OBDELIXOfficeToolsSinkClass p in sinks)
                p.DoEvent("Quit", null);
            if (events != null)
                events.DoQuit();
        }
        /// <summary>
        /// saveAsUI is passed by value, while cancel is passed by reference so the handler's choice
        /// reaches the host.
        /// </summary>
        void IMapPointApplicationEvents.BeforeSave(bool saveAsUI, ref bool cancel)
        {
            if (events != null)
                events.DoBeforeSave(saveAsUI, ref cancel);
        }
        void IMapPointApplicationEvents.BeforeClose(ref bool cancel)
        {
            if (events != null)
                events.DoBeforeClose(ref cancel);
        }
    }
    #endregion MapPointApplicationEvents_SinkHelper
    #region PublisherApplicationEvents_SinkHelper
    /// <summary>
    /// Uses the same connect, release and forwarding scheme as the sink above; only the interface
    /// ID and the event set differ.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class PublisherApplicationEvents_SinkHelper : IPublisherApplicationEvents, IDisposable 
    {
        private UCOMIConnectionPoint m_oConnectionPoint;
        private int m_Cookie;
        bool disposed = false;
        private OBDELIXPublisherAppEvents events = null;
        OBDELIXAddinModule owner;
        public PublisherApplicationEvents_SinkHelper(OBDELIXAddinModule owner)
        {
            m_oConnectionPoint = null;
            m_Cookie = 0;
            this.owner = owner;
        }

        ~PublisherApplicationEvents_SinkHelper() { Dispose(); }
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

        internal bool ConnectTo(object app, object events)
        {
            if (m_Cookie != 0)
                return false;
            if (events is OBDELIXPublisherAppEvents)
                this.events = events as OBDELIXPublisherAppEvents;
            // Everything from here to the end of the lock matches the sink above, so a changed
            // interface ID below is the only thing that alters which events arrive.
            lock(this)
            {
				try
				{
					Guid IID_ApplicationEvents = new Guid("00021240-0000-0000-C000-000000000046");
					UCOMIConnectionPointContainer c = (UCOMIConnectionPointContainer) app;
					c.FindConnectionPoint(ref IID_ApplicationEvents, out m_oConnectionPoint);
					if (m_oConnectionPoint != null)
						m_oConnectionPoint.Advise(this, out m_Cookie);
					c = null;
				}
				catch
				{return false;}
				return m_Cookie > 0;
            }
        }

        internal void RemoveConnection()
        {
            lock(this)
            {
                try 
                {
                    if((m_Cookie != 0) && (m_oConnectionPoint != null)) 
                    {
                        m_oConnectionPoint.Unadvise(m_Cookie);
                        Globals.ReleaseComObject(m_oConnectionPoint);
                    }
                }
                catch {}
                finally 
                {
                    m_Cookie = 0;
                    m_oConnectionPoint = null;
                }
            }
        }
        /// <summary>
        /// Window arguments go to Globals.ReleaseComObject after forwarding, whether or not a
        /// handler is attached.
        /// </summary>
        void IPublisherApplicationEvents.WindowActivate(object window)
        {
            if (events != null)
                events.DoWindowActivate(window);
            Globals.ReleaseComObject(window);
        }
        void IPublisherApplicationEvents.WindowDeactivate(object window)
        {
            if (events != null)
                events.DoWindowDeactivate(window);
            Globals.ReleaseComObject(window);
        }
        void IPublisherApplicationEvents.WindowPageChange(object view)
        {
            if (events != null)
                events.DoWindowPageChange(view);
            Globals.ReleaseComObject(view);
        }
        /// <summary>
        /// Notifies the OfficeTools sinks before the events component, in the same order and with
        /// the same cast rule as the other Quit handlers.
        /// </summary>
        void IPublisherApplicationEvents.Quit()
        {
            var sinks = owner.FindSink(Consts.OBDELIXOfficeToolsID);
            if (sinks != null) foreach (OBDELIXOfficeToolsSinkClass p in sinks)
                p.DoEvent("Quit", null);
            if (events != null)
                events.DoQuit();
        }
        void IPublisherApplicationEvents.NewDocument(object document)
        {
            if (events != null)
                events.DoNewDocument(document);
            Globals.ReleaseComObject(document);
        }
        void IPublisherApplicationEvents.DocumentOpen(object document)
        {
            if (events != null)
                events.DoDocumentOpen(document);
            Globals.ReleaseComObject(document);
        }
        void IPublisherApplicationEvents.DocumentBeforeClose(object document, ref bool cancel)
        {
            if (events != null)
                events.DoDocumentBeforeClose(document, ref cancel);
            Globals.ReleaseComObject(document);
        }
        void IPublisherApplicationEvents.MailMergeAfterMerge(object document)
        {
            if (events != null)
                events.DoMailMergeAfterMerge(document);
            Globals.ReleaseComObject(document);
        }
        void IPublisherApplicationEvents.MailMergeAfterRecordMerge(object document)
        {
            if (events != null)
                events.DoMailMergeAfterRecordMerge(document);
            Globals.ReleaseComObject(document);
        }
        /// <summary>
        /// startRecord and endRecord pass through unchanged; only cancel can carry a value back to
        /// the host.
        /// </summary>
        void IPublisherApplicationEvents.MailMergeBeforeMerge(object document, long startRecord, long endRecord, ref bool cancel)
        {
            if (events != null)
                events.DoMailMergeBeforeMerge(document, startRecord, endRecord, ref cancel);
            Globals.ReleaseComObject(document);
        }
        void IPublisherApplicationEvents.MailMergeBeforeRecordMerge(object document, ref bool cancel)
        {
            if (events != null)
                events.DoMailMergeBeforeRecordMerge(document, ref cancel);
            Globals.ReleaseComObject(document);
        }
        void IPublisherApplicationEvents.MailMergeDataSourceLoad(object document)
        {
            if (events != null)
                events.DoMailMergeDataSourceLoad(document);
            Globals.ReleaseComObject(document);
        }
        void IPublisherApplicationEvents.MailMergeWizardSendToCustom(object document)
        {
            if (events != null)
                events.DoMailMergeWizardSendToCustom(document);
            Globals.ReleaseComObject(document);
        }
        void IPublisherApplicationEvents.MailMergeWizardStateChange(object document, int fromState)
        {
            if (events != null)
                events.DoMailMergeWizardStateChange(document, fromState);
            Globals.ReleaseComObject(document);
        }
        void IPublisherApplicationEvents.MailMergeDataSourceValidate(object document, ref bool handled)
        {
            if (events != null)
                events.DoMailMergeDataSourceValidate(document, ref handled);
            Globals.ReleaseComObject(document);
        }
        void IPublisherApplicationEvents.MailMergeInsertBarcode(object document, ref bool okToInsert)
        {
            if (events != null)
                events.DoMailMergeInsertBarcode(document, ref okToInsert);
            Globals.ReleaseComObject(document);
        }
        void IPublisherApplicationEvents.MailMergeRecipientListClose(object document)
        {
            if (events != null)
                events.DoMailMergeRecipientListClose(document);
            Globals.ReleaseComObject(document);
        }
        /// <summary>
        /// bstrString is passed by reference, so a string the handler writes into it is what the
        /// host receives. The document is released afterwards, as in the other mail merge events.
        /// </summary>
        void IPublisherApplicationEvents.MailMergeGenerateBarcode(object document, ref string bstrString)
        {
            if (events != null)
                events.DoMailMergeGenerateBarcode(document, ref bstrString);
            Globals.ReleaseComObject(document);
        }
        void IPublisherApplicationEvents.MailMergeWizardFollowUpCustom(object document)
        {
            if (events != null)
                events.DoMailMergeWizardFollowUpCustom(document);
            Globals.ReleaseComObject(document);
        }
        void IPublisherApplicationEvents.BeforePrint(object document, ref bool cancel)
        {
            if (events != null)
                events.DoBeforePrint(document, ref cancel);
            Globals.ReleaseComObject(document);
        }
        void IPublisherApplicationEvents.AfterPrint(object document)
        {
            if (events != null)
                events.DoAfterPrint(document);
            Globals.ReleaseComObject(document);
        }
        /// <summary>
        /// The catalog UI events carry no arguments, so nothing is released.
        /// </summary>
        void IPublisherApplicationEvents.ShowCatalogUI()
        {
            if (events != null)
                events.DoShowCatalogUI();
        }
        void IPublisherApplicationEvents.HideCatalogUI()
        {
            if (events != null)
                events.DoHideCatalogUI();
        }
    }
    #endregion PublisherApplicationEvents_SinkHelper
    #region FrontPageApplicationEvents_SinkHelper
    /// <summary>
    /// Follows the same connection cycle as the sinks above. Its handlers hand web, page window or
    /// web window arguments to Globals.ReleaseComObject after forwarding.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class FrontPageApplicationEvents_SinkHelper : IFrontPageApplicationEvents, IDisposable 
    {
        private UCOMIConnectionPoint m_oConnectionPoint;
        private int m_Cookie;
        bool disposed = false;
        private OBDELIXFrontPageAppEvents events = null;
        OBDELIXAddinModule owner;
        public FrontPageApplicationEvents_SinkHelper(OBDELIXAddinModule owner)
        {
            m_oConnectionPoint = null;
            m_Cookie = 0;
            this.owner = owner;
        }

        ~FrontPageApplicationEvents_SinkHelper() { Dispose(); }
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

        internal bool ConnectTo(object app, object events)
        {
            if (m_Cookie != 0)
                return false;
            if (events is OBDELIXFrontPageAppEvents)
                this.events = events as OBDELIXFrontPageAppEvents;
            lock(this)
            {
				try
				{
					Guid IID_ApplicationEvents = new Guid("F5D15700-E9D8-11D1-B0DF-00C04FA30A8B");
					UCOMIConnectionPointContainer c = (UCOMIConnectionPointContainer) app;
					c.FindConnectionPoint(ref IID_ApplicationEvents, out m_oConnectionPoint);
					if (m_oConnectionPoint != null)
						m_oConnectionPoint.Advise(this, out m_Cookie);
					c = null;
				}
				catch
				{return false;}
				return m_Cookie > 0;
            }
        }

        internal void RemoveConnection()
        {
            lock(this)
            {
                try 
                {
                    if((m_Cookie != 0) && (m_oConnectionPoint != null)) 
                    {
                        m_oConnectionPoint.Unadvise(m_Cookie);
                        Globals.ReleaseComObject(m_oConnectionPoint);
                    }
                }
                catch {}
                finally 
                {
                    m_Cookie = 0;
                    m_oConnectionPoint = null;
                }
            }
        }
        void IFrontPageApplicationEvents.OnWebNew(object web)
        {
            if (events != null)
                events.DoOnWebNew(web);
            Globals.ReleaseComObject(web);
        }
        void IFrontPageApplicationEvents.OnWebOpen(object web)
        {
            if (events != null)
                events.DoOnWebOpen(web);
            Globals.ReleaseComObject(web);
        }
        void IFrontPageApplicationEvents.OnWebClose(object web, ref bool cancel)
        {
            if (events != null)
                events.DoOnWebClose(web, ref cancel);
            Globals.ReleaseComObject(web);
        }
        /// <summary>
        /// destination is a plain string passed through to the handler; only cancel can flow back
        /// to the host.
        /// </summary>
        void IFrontPageApplicationEvents.OnBeforeWebPublish(object web, string destination, ref bool cancel)
        {
            if (events != null)
                events.DoOnBeforeWebPublish(web, destination, ref cancel);
            Globals.ReleaseComObject(web);
        }
        /// <summary>
        /// success is passed by reference, so the handler can read the outcome and change what the
        /// host sees.
        /// </summary>
        void IFrontPageApplicationEvents.OnAfterWebPublish(object web, ref bool success)
        {
            if (events != null)
                events.DoOnAfterWebPublish(web, ref success);
            Globals.ReleaseComObject(web);
        }
        void IFrontPageApplicationEvents.OnPageNew(object pageWindow)
        {
            if (events != null)
                events.DoOnPageNew(pageWindow);
            Globals.ReleaseComObject(pageWindow);
        }
        void IFrontPageApplicationEvents.OnPageOpen(object pageWindow)
        {
            if (events != null)
                events.DoOnPageOpen(pageWindow);
            Globals.ReleaseComObject(pageWindow);
        }
        void IFrontPageApplicationEvents.OnPageClose(object pageWindow, ref bool cancel)
        {
            if (events != null)
                events.DoOnPageClose(pageWindow, ref cancel);
            Globals.ReleaseComObject(pageWindow);
        }
        /// <summary>
        /// Both saveAsUI and cancel are passed by reference, so a handler may change either one
        /// before the host continues. pageWindow is released after the handler returns.
        /// </summary>
        void IFrontPageApplicationEvents.OnBeforePageSave(object pageWindow, ref bool saveAsUI, ref bool cancel)
        {
            if (events != null)
                events.DoOnBeforePageSave(pageWindow, ref saveAsUI, ref cancel);
            Globals.ReleaseComObject(pageWindow);
        }
        void IFrontPageApplicationEvents.OnAfterPageSave(object pageWindow, ref bool success)
        {
            if (events != null)
                events.DoOnAfterPageSave(pageWindow, ref success);
            Globals.ReleaseComObject(pageWindow);
        }
        void IFrontPageApplicationEvents.WindowActivate(object webWindow)
        {
            if (events != null)
                events.DoWindowActivate(webWindow);
            Globals.ReleaseComObject(webWindow);
        }
        void IFrontPageApplicationEvents.WindowDeactivate(object webWindow)
        {
            if (events != null)
                events.DoWindowDeactivate(webWindow);
            Globals.ReleaseComObject(webWindow);
        }
    }
    #endregion FrontPageApplicationEvents_SinkHelper
    #region InfoPathApplicationEvents_SinkHelper
    /// <summary>
    /// Uses the same connection cycle as the other sinks, and also drives command bar reconnection
    /// and custom task panes on the owner when a window activates or a document is created or
    /// opened.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class InfoPathApplicationEvents_SinkHelper : IInfoPathApplicationEvents, IDisposable 
    {
        private UCOMIConnectionPoint m_oConnectionPoint;
        private int m_Cookie;
        bool disposed = false;
        private OBDELIXInfoPathAppEvents events = null;
        OBDELIXAddinModule owner;
        public InfoPathApplicationEvents_SinkHelper(OBDELIXAddinModule owner)
        {
            m_oConnectionPoint = null;
            m_Cookie = 0;
            this.owner = owner;
        }

        ~InfoPathApplicationEvents_SinkHelper() { Dispose(); }
        /// <summary>
        /// Besides the connection point, this Dispose also passes the events component to
        /// Globals.ReleaseComObject.
        /// </summary>
        public void Dispose()
        {
            if (!disposed)
            {
                disposed = true;
                if (m_oConnectionPoint != null)
                    Globals.ReleaseComObject(m_oConnectionPoint);
                if (events != null)
                    Globals.ReleaseComObject(events);
            }
            GC.SuppressFinalize(this);
        }

        internal bool ConnectTo(object app, object events)
        {
            if (m_Cookie != 0)
                return false;
            if (events is OBDELIXInfoPathAppEvents)
                this.events = events as OBDELIXInfoPathAppEvents;
            lock(this)
            {
				try
				{
					Guid IID_ApplicationEvents = new Guid("096CD72D-0786-11D1-95FA-0080C78EE3BB");
					// Reads the host's Events property by late binding into the events parameter.
					// The field was already set from the caller's argument above, so this read
					// does not change which component receives forwarded events. If the read
					// throws, the catch returns false before any connection point is looked up.
					events = app.GetType().InvokeMember("Events", BindingFlags.GetProperty, null, app, null);
					UCOMIConnectionPointContainer c = (UCOMIConnectionPointContainer) app;
					c.FindConnectionPoint(ref IID_ApplicationEvents, out m_oConnectionPoint);
					if (m_oConnectionPoint != null)
						m_oConnectionPoint.Advise(this, out m_Cookie);
					c = null;
				}
				catch
				{return false;}
				return m_Cookie > 0;
            }
        }

        internal void RemoveConnection()
        {
            lock(this)
            {
                try 
                {
                    // The events component is released together with the connection point, but
                    // only when a live subscription existed.
                    if((m_Cookie != 0) && (m_oConnectionPoint != null)) 
                    {
                        m_oConnectionPoint.Unadvise(m_Cookie);
                        Globals.ReleaseComObject(m_oConnectionPoint);
                        Globals.ReleaseComObject(events);
                    }
                }
                catch {}
                finally 
                {
                    m_Cookie = 0;
                    m_oConnectionPoint = null;
                }
            }
        }

        /// <summary>
        /// Refreshes command bars for the activated window, then forwards the event. The finally
        /// block runs even if the command bar work throws, so CommandBarsObj is reset, the handler
        /// still runs and both arguments are released before the exception reaches the host.
        /// </summary>
        void IInfoPathApplicationEvents.WindowActivate(object document, object window)
        {
            try
            {
                try
                {
                    // If the property read throws, the assignment is skipped. If it returns
                    // something that is not _ICommandBars, the as cast stores null.
                    owner.CommandBarsObj = window.GetType().InvokeMember("CommandBars", BindingFlags.GetProperty, null, window, null) as _ICommandBars;
                }
                catch
                {}
                // Command bars are processed only when the owner has a container.
                if (owner.GetContainer() != null)
                {
                    OBDELIXCommandBar cmdBar = null;
                    foreach (IComponent component in owner.GetCommandBarList().GetValueList())
                    {
                        // Outlook explorer and inspector bars are never touched here, and neither
                        // is any component that is not an OBDELIXCommandBar.
                        if (component is OBDELIXOlExplorerCommandBar || component is OBDELIXOlInspectorCommandBar)
                            continue;
                        if (!(component is OBDELIXCommandBar))
                            continue;
                        cmdBar = component as OBDELIXCommandBar;
                        // AddinModule is set on every OBDELIXCommandBar reaching this point,
                        // before the host check, so even bars skipped below point at this owner.
                        cmdBar.AddinModule = owner;
                        // Tests that SupportedApps contains every bit of HostType. Example: with
                        // HostType 0x4 and SupportedApps 0x5, 0x5 & 0x4 = 0x4, so the bar is
                        // processed; with SupportedApps 0x1 the result is 0 and the bar is
                        // skipped. A HostType of 0 would match every bar.
                        if ((cmdBar.SupportedApps & (owner.HostType)) == (owner.HostType))
                        {
                            // The native bar is looked up by name on every activation. A bar not
                            // yet connected is added through InternalAddCmdBar, and a connected
                            // one only has its controls reconnected.
                            cmdBar.CommandBarObj = owner.FindCommandBarObj(cmdBar.CommandBarName);
                            if (!cmdBar._IsConnected)
                                owner.InternalAddCmdBar(cmdBar, true);
                            else
                                cmdBar.ReconnectControls();
                        }
                    }
                }
            }
            finally
            {
                // Reset first in the finally, so CommandBarsObj is null by the time the handler
                // and AddCustomTaskPanes run.
                owner.CommandBarsObj = null;
                if (events != null)
                    events.DoWindowActivate(document, window);
                // Task panes are added for this window only when the owner has a CTPFactory.
                if (owner.CTPFactory != null)
                    owner.AddCustomTaskPanes(window, String.Empty);

                // Both arguments are released last, after the handler and the task pane step have
                // used them.
                Globals.ReleaseComObject(document);
                Globals.ReleaseComObject(window);
            }
        }
        /// <summary>
        /// Both the document and the window are released after forwarding, whether or not a handler
        /// is attached.
        /// </summary>
        void IInfoPathApplicationEvents.WindowDeactivate(object document, object window)
        {
            if (events != null)
                events.DoWindowDeactivate(document, window);
            Globals.ReleaseComObject(document);
            Globals.ReleaseComObject(window);
        }
        void IInfoPathApplicationEvents.WindowSize(object document, object window)
        {
            if (events != null)
                events.DoWindowSize(document, window);
            Globals.ReleaseComObject(document);
            Globals.ReleaseComObject(window);
        }
        /// <summary>
        /// fCancel is passed by reference, so the handler's choice reaches the host; the document
        /// is released afterwards.
        /// </summary>
        void IInfoPathApplicationEvents.XDocumentBeforeClose(object document, ref bool fCancel)
        {
            if (events != null)
                events.DoXDocumentBeforeClose(document, ref fCancel);
            Globals.ReleaseComObject(document);
        }
        void IInfoPathApplicationEvents.XDocumentBeforePrint(object document, ref bool fCancel)
        {
            if (events != null)
                events.DoXDocumentBeforePrint(document, ref fCancel);
            Globals.ReleaseComObject(document);
        }
        void IInfoPathApplicationEvents.XDocumentBeforeSave(object document, ref bool fCancel)
        {
            if (events != null)
                events.DoXDocumentBeforeSave(document, ref fCancel);
            Globals.ReleaseComObject(document);
        }
        /// <summary>
        /// Forwards the event first. Then, if CTPFactory is set, it fetches the host's ActiveWindow
        /// by late binding and adds task panes to it. The inner finally releases that window even
        /// if AddCustomTaskPanes throws, and the outer one releases the document whatever happens.
        /// </summary>
        void IInfoPathApplicationEvents.NewXDocument(object document)
        {
            object aWindow = null;
            try 
            {
                if (events != null)
                    events.DoNewXDocument(document);
                if(owner.CTPFactory != null) 
                {
                    try 
                    {
                        // The window comes from the host's ActiveWindow, because this event
                        // supplies only the document.
                        aWindow = owner.HostApplication.GetType().InvokeMember("ActiveWindow", BindingFlags.GetProperty, null, owner.HostApplication, null);
                        owner.AddCustomTaskPanes(aWindow, String.Empty);
                    }
                    finally 
                    {
                        // aWindow stays null if the ActiveWindow read throws, so the check skips
                        // the release in that case.
                        if(aWindow != null)
                            Globals.ReleaseComObject(aWindow);
                    }
                }
            }
            finally 
            {
                Globals.ReleaseComObject(document);
            }
        }
        /// <summary>
        /// Takes the same steps as NewXDocument for an opened document: forward, add task panes to
        /// the active window, then release the window and the document.
        /// </summary>
        void IInfoPathApplicationEvents.XDocumentOpen(object document)
        {
            object aWindow = null;
            try 
            {
                if (events != null)
                    events.DoXDocumentOpen(document);
                if(owner.CTPFactory != null) 
                {
                    try 
                    {
                        aWindow = owner.HostApplication.GetType().InvokeMember("ActiveWindow", BindingFlags.GetProperty, null, owner.HostApplication, null);
                        owner.AddCustomTaskPanes(aWindow, String.Empty);
                    }
                    finally 
                    {
                        if(aWindow != null)
                            Globals.ReleaseComObject(aWindow);
                    }
                }
            }
            finally 
            {
                Globals.ReleaseComObject(document);
            }
        }
        /// <summary>
        /// This event has no arguments, so it is only forwarded.
        /// </summary>
        void IInfoPathApplicationEvents.XDocumentChange()
        {
            if (events != null)
                events.DoXDocumentChange();
        }
        /// <summary>
        /// The OfficeTools sinks are notified before DoQuit, as in the other sinks' Quit handlers.
        /// </summary>
        void IInfoPathApplicationEvents.Quit()
        {
            var sinks = owner.FindSink(Consts.OBDELIXOfficeToolsID);
            if (sinks != null) foreach (OBDELIXOfficeToolsSinkClass p in sinks)
                p.DoEvent("Quit", null);
            if (events != null)
                events.DoQuit();
        }
    }
    #endregion InfoPathApplicationEvents_SinkHelper
	}
}
