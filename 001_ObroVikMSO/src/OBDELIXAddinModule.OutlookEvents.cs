/*
 * Receives Outlook application, Explorers and per-explorer COM events through connection points
 * and turns them into calls on the add-in's handler object and on its command bars, option pages
 * and task panes. Each helper finds a connection point by interface ID, advises it with itself as
 * the sink and keeps the cookie; RemoveConnection later unadvises with that cookie and resets it
 * to zero so ConnectTo can run again. The application events come in three sink variants whose COM
 * interfaces differ in return types and in how many events they carry, and the later two also hook
 * reminders after a successful connect. The Explorers sink wraps each new window in an explorer
 * helper kept in the module's explorer list, and that helper sets up command bars on activation
 * and folder switches and removes itself on close. Object arguments of most event methods are
 * released right after the handler returns, so handlers must not keep them.
 */
namespace ObroVik.MSO {
  #region Using directives

  using System;
  using System.Reflection;
  using System.Runtime.InteropServices;
  using System.Runtime.Remoting;
  using System.Runtime.Remoting.Lifetime;
  using System.Windows.Forms;
  using System.Drawing.Design;
  using System.ComponentModel;
  using System.ComponentModel.Design;

  using Extensibility;
  using Microsoft.Win32;

  #endregion

  #region OBDELIXAddinModule

  public partial class OBDELIXAddinModule : Component, IDTExtensibility2, ICustomTaskPaneConsumer,
    IRibbonExtensibility, IFormRegionStartup, UCOMIConnectionPointContainer, UCOMIEnumConnectionPoints {

    #region OlApplicationEvents_BaseLogic

    abstract public partial class OlApplicationEvents_BaseLogic : IDisposable {

      /// <summary>
      /// Finds the connection point whose interface ID GetGUID supplies on the application object
      /// and advises it with this sink. When a cookie was issued and a handler object is set, it
      /// fires the handler's startup call before returning true.
      /// </summary>
      internal virtual bool ConnectTo(object app, object events) {
        // A nonzero cookie means this sink is already advised; returning false here keeps the held
        // cookie from being overwritten by a second Advise.
        if (m_Cookie != 0) return false;
        // events changes only when a OBDELIXOutlookAppEvents is passed. Any other value keeps the
        // previous handler object.
        if (events is OBDELIXOutlookAppEvents)  this.events = events as OBDELIXOutlookAppEvents;
        // Locking on the helper serialises this connect with RemoveConnection, which takes the
        // same lock before touching the cookie.
        lock (this) {
          try {
            Guid AppGUID = new Guid(GetGUID());
            // The cast throws if app is not a connection point container; the catch below turns
            // that, or any failure of FindConnectionPoint or Advise, into a false result.
            UCOMIConnectionPointContainer app2 = (UCOMIConnectionPointContainer) app;
            app2.FindConnectionPoint(ref AppGUID, out m_oConnectionPoint);
            if (m_oConnectionPoint != null)
              m_oConnectionPoint.Advise(this, out m_Cookie);
          }
          catch { return false; }
        }
        // DoStartup runs outside the lock and only for a cookie above zero, so the handler sees
        // startup only for a live connection.
        if (m_Cookie > 0 && this.events != null)
          this.events.DoStartup();
        return m_Cookie > 0;
      }

      /// <summary>
      /// Reminders are disconnected first, then the cookie is unadvised. The finally block zeroes
      /// the cookie and drops the connection point even when Unadvise throws, which lets ConnectTo
      /// succeed again later.
      /// </summary>
      internal void RemoveConnection() {
        remindersCollection.RemoveConnection();
        lock (this) {
          try {
            if (m_Cookie != 0 && m_oConnectionPoint != null) {
              m_oConnectionPoint.Unadvise(m_Cookie);
              Globals.ReleaseComObject(m_oConnectionPoint);
            }
          }
          catch { }
          finally { m_Cookie = 0; m_oConnectionPoint = null; }
        }
      }

      /// <summary>
      /// The user handler runs first and may set cancel. Only an uncancelled send records the
      /// item's inspector command bars through SaveInspCommandBars, keyed by the item's Class
      /// value.
      /// </summary>
      internal void DoItemSend(object item, ref bool cancel) {
        int itemType = 0;
        object explorer = null;
        IOlInspector oInspector = null;
        ICommandBars commandBars = null;
        try {
          if (events != null) events.DoItemSend(item, ref cancel);
          if (!cancel) {
            try {
              // ActiveExplorer serves only as a presence test and is released at once; with no
              // open explorer window nothing is saved.
              explorer = owner.HostApplication.GetType().InvokeMember(
                "ActiveExplorer", BindingFlags.InvokeMethod,
                null, owner.HostApplication, null);
              if (explorer != null) {
                Globals.ReleaseComObject(explorer);
                // Class and GetInspector are read by late binding. Any throw in this block,
                // including a null inspector at the CommandBars read, leaves commandBars null, so
                // nothing is saved and the send still proceeds.
                itemType = Convert.ToInt32(item.GetType().InvokeMember(
                  "Class",BindingFlags.GetProperty,	
                  null,	item,	null));
                
                oInspector = item.GetType().InvokeMember("GetInspector",
                  BindingFlags.GetProperty,	
                  null,	item,	null) as IOlInspector;
                commandBars = oInspector.CommandBars as ICommandBars;
              }
            }
            catch {}
            finally {
              // The inspector is released here while its CommandBars object stays alive for
              // SaveInspCommandBars and is released in the outer finally.
              if (oInspector != null) Globals.ReleaseComObject(oInspector);
            }
            if (commandBars != null)
              owner.SaveInspCommandBars(commandBars, itemType);
          }
        }
        finally {
          if (commandBars != null) Globals.ReleaseComObject(commandBars);
          // The item is released whether or not the handler or the save threw.
          Globals.ReleaseComObject(item);
        }
      }

      /// <summary>
      /// Adds at most one options page; a page named by ProgID takes precedence over one given by
      /// PageType with a control. In both branches the handler may cancel through
      /// DoBeforeOptionPageAdd and Add failures go to DoError. DoOptionsPagesAdd then runs even
      /// when neither kind is configured, and the pages collection is released last.
      /// </summary>
      internal void DoOptionsPagesAdd(object pages) {
        bool cancel;
        if (owner.PageProgID != string.Empty) {
          cancel = false;
          OBDELIXOlFolderPage page = new OBDELIXOlFolderPage();
          page.SetModule(owner);
          page.PageTitle = owner.PageTitle;
          page.PageProgID = owner.PageProgID;
          if (events != null) events.DoBeforeOptionPageAdd(page, ref cancel);
          // In the ProgID branch the control is cleared after the handler runs, so any control the
          // handler assigned is not passed on; Add receives only the ProgID and a name.
          page.PageControl = null;
          if (!cancel) {
            try {
              string PName = "New Page";
              // An empty title falls back to the fixed caption: with PageTitle empty, Add receives
              // (PageProgID, "New Page").
              if (page.PageTitle != string.Empty) PName = page.PageTitle;
              pages.GetType().InvokeMember(
                "Add", BindingFlags.InvokeMethod, null, pages,
                new object[] {page.PageProgID, PName});
            }
            catch(Exception e) {
              owner.DoError(this, e);
            }
          }
        }
        else if (owner.PageType != string.Empty) {
          cancel = false;
          OBDELIXOlFolderPage page = new OBDELIXOlFolderPage();
          page.SetModule(owner);
          page.PageTitle = owner.PageTitle;
          page.PageType = owner.PageType;
          // Here Add receives the control instead of a ProgID, together with the title, which is
          // passed even when empty.
          page.PageControl = owner.PageControl;
          if (events != null) events.DoBeforeOptionPageAdd(page, ref cancel);
          if (!cancel) {
            try {
              pages.GetType().InvokeMember(
                "Add", BindingFlags.InvokeMethod, null, pages,
                new object[] {page.PageControl, page.PageTitle});
            }
            catch (Exception e) {
              owner.DoError(this, e);
            }
          }
          // The page's control reference is cleared after the Add attempt, whether it succeeded,
          // failed or was cancelled.
          page.PageControl = null;
        }
        if (events != null)
          events.DoOptionPagesAdd(pages);
        Globals.ReleaseComObject(pages);
      }

      /// <summary>
      /// Reads the application's Reminders collection by late binding and hands it to the reminders
      /// helper with the handler object stored by ConnectTo. If the lookup throws, the reminders
      /// helper receives null; the events argument itself is not used here.
      /// </summary>
      internal void DoConnectToReminders(object app, object events) {
        object reminders = null;
        try {
          reminders = app.GetType().InvokeMember(
            "Reminders", BindingFlags.GetProperty,	
            null,	app,	null);
        }
        catch {}
        remindersCollection.ConnectTo(reminders, this.events);
      }
    }

    #endregion

    #region OlApplicationEvents_SinkHelper

    /// <summary>
    /// Sink for the event interface whose methods return void. Each method forwards to the shared
    /// logic or to the handler object; when no handler is set, only the releases run.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class OlApplicationEvents_SinkHelper : OlApplicationEvents_BaseLogic,
      IOutlookApplicationEvents {

      public OlApplicationEvents_SinkHelper(OBDELIXAddinModule owner, string hostVersion) :
        base(owner, hostVersion) { }
      
      /// <summary>
      /// Runs Dispose if the sink is collected without having been disposed.
      /// </summary>
      ~OlApplicationEvents_SinkHelper() { Dispose(); }

      /// <summary>
      /// Interface ID looked up by ConnectTo; it has to belong to the event interface this class
      /// implements for Advise to accept the sink.
      /// </summary>
      protected override string GetGUID() { return "0006304E-0000-0000-C000-000000000046"; }

      void IOutlookApplicationEvents.ItemSend(object item, ref bool cancel) {
        DoItemSend(item, ref cancel);
      }

      void IOutlookApplicationEvents.NewMail() {
        if (events != null)
          events.DoNewMail();
      }

      /// <summary>
      /// The reminder item is released once the handler returns.
      /// </summary>
      void IOutlookApplicationEvents.Reminder(object item) {
        if (events != null)
          events.DoReminder(item);
        Globals.ReleaseComObject(item);
      }

      void IOutlookApplicationEvents.OptionsPagesAdd(object pages) {
        DoOptionsPagesAdd(pages);
      }

      /// <summary>
      /// Nothing happens here; the handler's startup call comes from ConnectTo once Advise
      /// succeeds.
      /// </summary>
      void IOutlookApplicationEvents.Startup() { }

      void IOutlookApplicationEvents.Quit() {
        if (events != null) events.DoQuit();
      }
    }

    #endregion

    #region OlApplicationEvents_10_SinkHelper

    /// <summary>
    /// Sink for the interface whose methods mostly return an int status of 0. It adds
    /// search-completion and logon events to the base set.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class OlApplicationEvents_10_SinkHelper : OlApplicationEvents_BaseLogic,
      IOutlookApplicationEvents_10 {

      public OlApplicationEvents_10_SinkHelper(OBDELIXAddinModule owner, string hostVersion) :
        base(owner, hostVersion) {
      }
      ~OlApplicationEvents_10_SinkHelper() { Dispose(); }

      protected override string GetGUID() { return "0006300E-0000-0000-C000-000000000046"; }

      /// <summary>
      /// Reminders are hooked only after the application connection succeeded, so a failed or
      /// repeated connect leaves the reminders helper as it was.
      /// </summary>
      internal override bool ConnectTo(object app, object events) {
        bool result = base.ConnectTo(app, events);
        if (result)
          DoConnectToReminders(app, events);
        return result;
      }
      /// <summary>
      /// The 0 returned here and by the other int methods is the status passed back to the COM
      /// caller.
      /// </summary>
      int IOutlookApplicationEvents_10.ItemSend(object item, ref bool cancel) {
        DoItemSend(item, ref cancel);
        return 0;
      }

      int IOutlookApplicationEvents_10.NewMail() {
        if (events != null)
          events.DoNewMail();
        return 0;
      }

      int IOutlookApplicationEvents_10.Reminder(object item) {
        if (events != null)
          events.DoReminder(item);
        Globals.ReleaseComObject(item);
        return 0;
      }

      int IOutlookApplicationEvents_10.OptionsPagesAdd(object pages) {
        DoOptionsPagesAdd(pages);
        return 0;
      }

      int IOutlookApplicationEvents_10.Startup() {
        return 0;
      }

      int IOutlookApplicationEvents_10.Quit(){
        if (events != null) events.DoQuit();
        return 0;
      }

      /// <summary>
      /// These methods are void in this interface, unlike the int ones above; the search object is
      /// released after the handler.
      /// </summary>
      void IOutlookApplicationEvents_10.AdvancedSearchComplete(object searchObject) {
        if (events != null) events.DoAdvancedSearchComplete(searchObject);
        Globals.ReleaseComObject(searchObject);
      }

      void IOutlookApplicationEvents_10.AdvancedSearchStopped(object searchObject) {
        if (events != null) events.DoAdvancedSearchStopped(searchObject);
        Globals.ReleaseComObject(searchObject);
      }

      void IOutlookApplicationEvents_10.MAPILogonComplete() {
        if (events != null)
          events.DoMAPILogonComplete();
      }

    }

    #endregion

    #region OlApplicationEvents_11_SinkHelper

    /// <summary>
    /// Same int-status pattern as the previous sink, with NewMailEx, context menu, item load and
    /// folder sharing events added.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class OlApplicationEvents_11_SinkHelper : OlApplicationEvents_BaseLogic,
      IOutlookApplicationEvents_11 {

      public OlApplicationEvents_11_SinkHelper(OBDELIXAddinModule owner, string hostVersion) :
        base(owner, hostVersion) { 
      }
      ~OlApplicationEvents_11_SinkHelper() { Dispose(); }

      protected override string GetGUID() { return "0006302C-0000-0000-C000-000000000046"; }

      internal override bool ConnectTo(object app, object events) {
        bool result = base.ConnectTo(app, events);
        if (result)
          DoConnectToReminders(app, events);
        return result;
      }
      int IOutlookApplicationEvents_11.ItemSend(object item, ref bool cancel) {
        DoItemSend(item, ref cancel);
        return 0;
      }

      int IOutlookApplicationEvents_11.NewMail() {
        if (events != null)
          events.DoNewMail();
        return 0;
      }

      int IOutlookApplicationEvents_11.Reminder(object item) {
        if (events != null)
          events.DoReminder(item);
        Globals.ReleaseComObject(item);
        return 0;
      }

      int IOutlookApplicationEvents_11.OptionsPagesAdd(object pages) {
        DoOptionsPagesAdd(pages);
        return 0;
      }

      int IOutlookApplicationEvents_11.Startup() {
        return 0;
      }

      int IOutlookApplicationEvents_11.Quit() {
        if (events != null) events.DoQuit();
        return 0;
      }

      int IOutlookApplicationEvents_11.AdvancedSearchComplete(object searchObject) {
        if (events != null) events.DoAdvancedSearchComplete(searchObject);
        Globals.ReleaseComObject(searchObject);
        return 0;
      }

      int IOutlookApplicationEvents_11.AdvancedSearchStopped(object searchObject) {
        if (events != null) events.DoAdvancedSearchStopped(searchObject);
        Globals.ReleaseComObject(searchObject);
        return 0;
      }

      int IOutlookApplicationEvents_11.MAPILogonComplete() {
        if (events != null)
          events.DoMAPILogonComplete();
        return 0;
      }

      /// <summary>
      /// The entry ID list arrives as a managed string, so nothing is released here.
      /// </summary>
      void IOutlookApplicationEvents_11.NewMailEx(String entryIDCollection) {
        if (events != null)
          events.DoNewMailEx(entryIDCollection);
      }

      /// <summary>
      /// Both the command bar and the attachment selection are released once the handler returns.
      /// </summary>
      int IOutlookApplicationEvents_11.AttachmentContextMenuDisplay(object commandBar, object attachmentSelection) {
        if (events != null)
          events.DoAttachmentContextMenuDisplay(commandBar, attachmentSelection);
        Globals.ReleaseComObject(commandBar);
        Globals.ReleaseComObject(attachmentSelection);
        return 0;
      }

      void IOutlookApplicationEvents_11.FolderContextMenuDisplay(object commandBar, object folder) {
        if (events != null)
          events.DoFolderContextMenuDisplay(commandBar, folder);
        Globals.ReleaseComObject(commandBar);
        Globals.ReleaseComObject(folder);
      }

      void IOutlookApplicationEvents_11.StoreContextMenuDisplay(object commandBar, object store) {
        if (events != null)
          events.DoStoreContextMenuDisplay(commandBar, store);
        Globals.ReleaseComObject(commandBar);
        Globals.ReleaseComObject(store);
      }

      void IOutlookApplicationEvents_11.ShortcutContextMenuDisplay(object commandBar, object shortcut) {
        if (events != null)
          events.DoShortcutContextMenuDisplay(commandBar, shortcut);
        Globals.ReleaseComObject(commandBar);
        Globals.ReleaseComObject(shortcut);
      }

      void IOutlookApplicationEvents_11.ViewContextMenuDisplay(object commandBar, object view) {
        if (events != null)
          events.DoViewContextMenuDisplay(commandBar, view);
        Globals.ReleaseComObject(commandBar);
        Globals.ReleaseComObject(view);
      }

      void IOutlookApplicationEvents_11.ItemContextMenuDisplay(object commandBar, object selection) {
        if (events != null)
          events.DoItemContextMenuDisplay(commandBar, selection);
        Globals.ReleaseComObject(commandBar);
        Globals.ReleaseComObject(selection);
      }
      
      /// <summary>
      /// The context menu object is passed on without a release, unlike the display events above.
      /// </summary>
      void IOutlookApplicationEvents_11.ContextMenuClose(OBDELIXOlContextMenu contextMenu) {
        if (events != null) 
          events.DoContextMenuClose(contextMenu);
      }

      void IOutlookApplicationEvents_11.ItemLoad(object item) {
        if (events != null)
          events.DoItemLoad(item);
        Globals.ReleaseComObject(item);
      }

      /// <summary>
      /// The handler can set cancel; the folder is released afterward either way.
      /// </summary>
      void IOutlookApplicationEvents_11.BeforeFolderSharingDialog(object folderToShare, ref bool cancel) {
        if (events != null) 
          events.DoBeforeFolderSharingDialog(folderToShare, ref cancel);
        Globals.ReleaseComObject(folderToShare);
      }
    }

    #endregion

    #region OlExplorersEvents_SinkHelper

    /// <summary>
    /// Listens for new-window events on the application's Explorers collection and owns the
    /// lifetime of the explorer helpers kept in the module's explorer list.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class OlExplorersEvents_SinkHelper : IExplorersEvents, IDisposable {
      private UCOMIConnectionPoint m_oConnectionPoint;
      /// <summary>
      /// Cookie from Advise; zero means not connected, which is what ConnectTo and RemoveConnection
      /// test.
      /// </summary>
      private int m_Cookie;
      private OBDELIXAddinModule module;
      private bool disposed = false;
      /// <summary>
      /// Explorers collection fetched in ConnectTo; it is the connection point container and is
      /// released on disconnect or dispose.
      /// </summary>
      private object explorersObj = null;
      /// <summary>
      /// Handler object passed on to every explorer helper this sink creates.
      /// </summary>
      private OBDELIXOutlookAppEvents events = null;

      public OlExplorersEvents_SinkHelper(OBDELIXAddinModule module) {
        m_oConnectionPoint = null;
        m_Cookie = 0;
        this.module = module;
      }
      ~OlExplorersEvents_SinkHelper() { Dispose(); }

      /// <summary>
      /// Releases the COM references once, guarded by disposed. It does not call Unadvise; that
      /// happens only in RemoveConnection.
      /// </summary>
      public void Dispose() {
        if (!disposed) {
          disposed = true;
          if (explorersObj != null)
            Globals.ReleaseComObject(explorersObj);
          if (m_oConnectionPoint != null)
            Globals.ReleaseComObject(m_oConnectionPoint);
        }
        // SuppressFinalize runs on every call, including the one from the finalizer.
        GC.SuppressFinalize(this);
      }

      /// <summary>
      /// Reads the Explorers property by late binding and advises its connection point. Returns
      /// true only when a cookie was issued, and false when already connected or when any step
      /// throws.
      /// </summary>
      internal bool ConnectTo(object app, object events) {
        if (m_Cookie != 0) return false;
        if (events is OBDELIXOutlookAppEvents)  this.events = events as OBDELIXOutlookAppEvents;
        lock (this) {
          try {
            explorersObj = app.GetType().InvokeMember("Explorers",
              BindingFlags.Public | BindingFlags.Instance | BindingFlags.GetProperty,
              null, app, null);
            if (explorersObj != null) {
              Guid ExplGUID = new Guid("00063078-0000-0000-C000-000000000046");
              UCOMIConnectionPointContainer explorers = 
                (UCOMIConnectionPointContainer) explorersObj;
              explorers.FindConnectionPoint(ref ExplGUID, out m_oConnectionPoint);
              if (m_oConnectionPoint != null)
                m_oConnectionPoint.Advise(this, out m_Cookie);
            }
          }
          catch { return false; }
        }
        return m_Cookie > 0;
      }

      internal void RemoveConnection() {
        lock (this) {
          try {
            if (m_Cookie != 0 && m_oConnectionPoint != null) {
              // Every explorer helper is disconnected and disposed before this sink's own
              // Unadvise. The finally block clears the explorer list even if a step throws.
              for (int i = 0; i < module.GetExplorerList().Count; i++) {
                OBDELIXAddinModule.OlExplorerEvents_BaseLogic explorer =
                  module.GetExplorerList()[i] as OBDELIXAddinModule.OlExplorerEvents_BaseLogic;
                explorer.RemoveConnection();
                explorer.Dispose();
              }
              m_oConnectionPoint.Unadvise(m_Cookie);
              Globals.ReleaseComObject(m_oConnectionPoint);
              Globals.ReleaseComObject(explorersObj);
            }
          }
          catch { }
          finally {
            m_Cookie = 0;
            explorersObj = null;
            m_oConnectionPoint = null;
            module.GetExplorerList().Clear();
          }
        }
      }

      /// <summary>
      /// Wraps a new window in a helper chosen by host version and connects it. On success it
      /// registers the helper, notifies controls and the handler, loads command bars and adds task
      /// panes.
      /// </summary>
      internal void DoNewExplorer(object sender, object explorer) {
        if (explorer != null) {
          OBDELIXAddinModule.OlExplorerEvents_BaseLogic explorerHelper;
          OBDELIXCommandBar cmdBar;
          object[] param = new object[] { explorer };
          // IndexOfOBDELIXString returning 0 tests for a prefix: a HostVersion starting "11." gets
          // the _10 helper, while one with any other leading number gets the plain helper.
          if (Globals.IndexOfOBDELIXString(module.HostVersion, "12.") == 0
              || Globals.IndexOfOBDELIXString(module.HostVersion, "11.") == 0
              || Globals.IndexOfOBDELIXString(module.HostVersion, "10.") == 0)
            explorerHelper = new OBDELIXAddinModule.OlExplorerEvents_10_SinkHelper(module);
          else
            explorerHelper = new OBDELIXAddinModule.OlExplorerEvents_SinkHelper(module);
          // Only a helper whose ConnectTo succeeded enters the list; a failed connect leaves the
          // window unregistered and skips everything below.
          if (explorerHelper != null && explorerHelper.ConnectTo(explorer, this.events)) {
            module.GetExplorerList().Add(explorerHelper);
            // Each advanced control on non-inspector bars supported by this host is told about the
            // new window through a non-public NewExplorer method on its adapter, called by
            // reflection.
            for (int i = 0; i < module.CommandBarsCount; i++)
              if (!(module.CommandBars(i) is OBDELIXOlInspectorCommandBar)) {
                cmdBar = module.CommandBars(i);
                // The mask test needs every bit of HostType in SupportedApps: with HostType 4 and
                // SupportedApps 6, 6 & 4 = 4 passes, while SupportedApps 2 gives 0 and the bar is
                // skipped.
                if ((cmdBar.SupportedApps & module.HostType) == module.HostType)
                  for (int k = 0; k < cmdBar.Controls.Count; k++)
                    if (cmdBar.Controls[k] is OBDELIXCommandBarAdvancedControl) {
                      OBDELIXCommandBarAdvancedControl control = cmdBar.Controls[k] as OBDELIXCommandBarAdvancedControl;
                      if (control.ControlAdapter != null)
                        control.ControlAdapter.GetType().InvokeMember("NewExplorer",
                          BindingFlags.InvokeMethod | BindingFlags.Instance | BindingFlags.NonPublic, 
                          null, control.ControlAdapter, param);
                    }
              }
            if (events != null) events.DoNewExplorer(explorer);
            module.LoadExplCommandBars();
            if (module.CTPFactory != null)
              module.AddCustomTaskPanes(explorer, string.Empty);
            // Activation runs here when the call did not come from the COM event (sender null) or
            // when the ribbon is present. Otherwise the firstStart flag set by ConnectTo makes the
            // first folder switch run it.
            if(sender == null || module.IsRibbonPresent) explorerHelper.DoExplorerActivate();
          }
        }
      }

      /// <summary>
      /// The COM event passes this as sender, so the activation at the end of DoNewExplorer then
      /// depends only on the ribbon check.
      /// </summary>
      void IExplorersEvents.NewExplorer(object explorer) { DoNewExplorer(this, explorer); }
    }

    #endregion

    #region OlExplorerEvents_BaseLogic

    /// <summary>
    /// Shared logic for one explorer window. Subclasses supply the event interface ID through
    /// GetGUID, and this class keeps the connection, a command bars event helper and the flag that
    /// defers activation to the first folder switch.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    abstract public class OlExplorerEvents_BaseLogic : IDisposable {
      private UCOMIConnectionPoint m_oConnectionPoint;
      private int m_Cookie;
      private bool disposed = false;
      /// <summary>
      /// Set by a successful ConnectTo and cleared by the first DoExplorerFolderSwitch or by
      /// RemoveConnection.
      /// </summary>
      private bool firstStart = false;
      protected OBDELIXAddinModule module;
      protected object explorerObj;
      protected OBDELIXOutlookAppEvents events = null;
      /// <summary>
      /// Created in the constructor and kept for the helper's life. It is connected in ConnectTo or
      /// later in DoExplorerActivate, disconnected in RemoveConnection and disposed in Dispose.
      /// </summary>
      private CommandBarsEvents_SinkHelper commandBarsUpdate = null;

      protected abstract string GetGUID();

      public OlExplorerEvents_BaseLogic(OBDELIXAddinModule module) {
        m_oConnectionPoint = null;
        m_Cookie = 0;
        this.module = module;
        commandBarsUpdate = new OBDELIXAddinModule.CommandBarsEvents_SinkHelper(module);
      }

      /// <summary>
      /// Runs once, guarded by disposed. It disposes the command bars helper and releases the
      /// explorer and connection point if they are still held.
      /// </summary>
      public void Dispose() {
        if (!disposed) {
          disposed = true;
          commandBarsUpdate.Dispose();
          if (explorerObj != null)
            Globals.ReleaseComObject(explorerObj);
          if (m_oConnectionPoint != null)
            Globals.ReleaseComObject(m_oConnectionPoint);
        }
        GC.SuppressFinalize(this);
      }

      /// <summary>
      /// Stores the explorer and advises its connection point. Once a cookie is issued it connects
      /// commandBarsUpdate to the explorer's CommandBars and sets firstStart; the local CommandBars
      /// reference is released in the finally.
      /// </summary>
      internal bool ConnectTo(object explorer, object events) {
        if (m_Cookie != 0) return false;
        if (events is OBDELIXOutlookAppEvents)  this.events = events as OBDELIXOutlookAppEvents;
        lock (this) {
          try {
            if (explorer != null) {
              explorerObj = explorer;

              Guid ExplGUID = new Guid(GetGUID());
              UCOMIConnectionPointContainer expl = 
                (UCOMIConnectionPointContainer) explorerObj;
              expl.FindConnectionPoint(ref ExplGUID,out m_oConnectionPoint);
              if (m_oConnectionPoint != null) {
                m_oConnectionPoint.Advise(this, out m_Cookie);
                if (m_Cookie > 0) {
                  object commandBars = null;
                  try {
                    commandBars = explorerObj.GetType().InvokeMember(
                      "CommandBars", BindingFlags.Public | BindingFlags.Instance | BindingFlags.GetProperty,	
                      null,	explorerObj,	null);
                    commandBarsUpdate.ConnectTo(commandBars, this.events);
                  }
                  finally {
                    if (commandBars != null) Globals.ReleaseComObject(commandBars);
                  }
                  firstStart = true;
                }
              }
            }
          }
          catch { return false; }
        }
        return m_Cookie > 0;
      }

      /// <summary>
      /// firstStart is cleared first, so a later folder switch does not run activation. The finally
      /// block zeroes the cookie and drops the explorer and connection point even when Unadvise
      /// throws.
      /// </summary>
      internal void RemoveConnection() {
        firstStart = false;
        commandBarsUpdate.RemoveConnection();
        lock (this) {
          try {
            if (m_Cookie != 0 && m_oConnectionPoint != null) {
              m_oConnectionPoint.Unadvise(m_Cookie);
              Globals.ReleaseComObject(m_oConnectionPoint);
              Globals.ReleaseComObject(explorerObj);
            }
          }
          catch { }
          finally {
            m_Cookie = 0;
            explorerObj = null;
            m_oConnectionPoint = null;
          }
        }
      }

      /// <summary>
      /// Publishes the explorer's CommandBars on module.CommandBarsObj for the command bar setup
      /// below and resets it to null in the finally, so that value holds only while this method
      /// runs.
      /// </summary>
      internal void DoExplorerActivate() {
        try {
          module.CommandBarsObj = explorerObj.GetType().InvokeMember(
            "CommandBars", BindingFlags.GetProperty,	
            null,	explorerObj,	null) as _ICommandBars;
        }
        catch {}
        if (events != null) events.DoExplorerAddCommandBars(explorerObj);
        if (module.GetContainer() != null)
          try {
            OBDELIXCommandBar ctrlPanel = null;
            object[] param = new object[] {explorerObj};
            // commandBarsUpdate is connected here when ConnectTo did not connect it, using the
            // same CommandBars object.
            if (!commandBarsUpdate.IsConnected)
              commandBarsUpdate.ConnectTo(module.CommandBarsObj, events);

            foreach (IComponent cmdBar in module.GetCommandBarList().GetValueList())
              if (!(cmdBar is OBDELIXOlInspectorCommandBar) && cmdBar is OBDELIXCommandBar) {
                ctrlPanel =  cmdBar as OBDELIXCommandBar;
                ctrlPanel.AddinModule = module;
                // With the ribbon present, only bars marked UseForRibbon are processed; without it
                // every non-inspector bar is.
                if (!module.IsRibbonPresent || ctrlPanel.UseForRibbon){
                  if ((ctrlPanel.SupportedApps & module.HostType) == module.HostType) {
                    ctrlPanel.CommandBarObj = module.FindCommandBarObj(ctrlPanel.CommandBarName);
                    // A bar not yet connected is created through InternalAddCmdBar; one already
                    // connected only has its controls reconnected.
                    if (!ctrlPanel._IsConnected) 
                      module.InternalAddCmdBar(ctrlPanel, true);
                    else
                      ctrlPanel.ReconnectControls();
                    for (int i = 0; i < ctrlPanel.Controls.Count; i++)
                      if (ctrlPanel.Controls[i] is OBDELIXCommandBarAdvancedControl) {
                        OBDELIXCommandBarAdvancedControl control = ctrlPanel.Controls[i] as OBDELIXCommandBarAdvancedControl;
                        if (control.ControlAdapter != null)
                          control.ControlAdapter.GetType().InvokeMember("ExplorerActivate",
                            BindingFlags.InvokeMethod | BindingFlags.Instance | BindingFlags.NonPublic, 
                            null, control.ControlAdapter, param);
                      }
                  }
                }
              }
            // Built-in controls are added after all custom bars. Any exception in this block stops
            // the remaining bars and controls, but CommandBarsObj is still reset.
            foreach (IComponent builtInCnt in module.GetBuiltInControlTagList().GetValueList()) {
              if(builtInCnt is OBDELIXBuiltInControl)
                module.InternalAddBuiltInControl(builtInCnt as OBDELIXBuiltInControl);}
          }
          catch {}
          finally {
            module.CommandBarsObj = null;
          }
        // The handler's activate event and the task panes follow the command bar setup, even when
        // it failed.
        if (events != null) events.DoExplorerActivate(explorerObj);
        if (module.CTPFactory != null)
          module.AddCustomTaskPanes(explorerObj, string.Empty);
      }

      /// <summary>
      /// On the first switch after ConnectTo, activation runs once before the folder checks. It
      /// then reads the active explorer's current folder and shows or hides each explorer command
      /// bar and scans its controls for that folder.
      /// </summary>
      internal void DoExplorerFolderSwitch() {
        if(firstStart) { DoExplorerActivate(); firstStart = false;}
        if (module.GetContainer() != null) {
          //EnableCommandBars
          OBDELIXOlExplorerCommandBar bar;
          // These stay 0 and empty when the active explorer or its folder cannot be read, and
          // those defaults are what the checks below receive.
          int DefaultItemType = 0;
          string FullCurFolderName = string.Empty;
          
          object explorer = null, curCurrentFolder = null;
          try {
            explorer = module.HostApplication.GetType().InvokeMember(
              "ActiveExplorer", 
              BindingFlags.GetProperty,	
              null, module.HostApplication, null);                        
            // A null ActiveExplorer makes this line throw; the catch keeps the defaults.
            curCurrentFolder = explorer.GetType().InvokeMember(
              "CurrentFolder", 
              BindingFlags.GetProperty,	
              null, explorer, null);
            if (curCurrentFolder != null) {
              DefaultItemType = Convert.ToInt32(curCurrentFolder.GetType().InvokeMember(
                "DefaultItemType", 
                BindingFlags.GetProperty,
                null, curCurrentFolder, null));
              FullCurFolderName = module.GetFullFolderName(curCurrentFolder, false);
            }
          }
          catch {}
          finally {
            if (curCurrentFolder != null) Globals.ReleaseComObject(curCurrentFolder);
            if (explorer != null) Globals.ReleaseComObject(explorer);
          }

          // Each bar has its own try, so a failure on one bar does not stop the others.
          foreach (IComponent cmdBar in module.GetCommandBarList().GetValueList())
            if (cmdBar is OBDELIXOlExplorerCommandBar) {
              bar = cmdBar as OBDELIXOlExplorerCommandBar;
              try {
                if(!bar.BuiltIn){
                  bool oldValue = bar.Enabled;
                  // Enabled comes from the bar's folder name, folder name list and item types
                  // checked against the current folder, and Visible follows it.
                  bar.Enabled = module.CheckExplorerCommandBarVisible(bar.FolderName, FullCurFolderName, bar.FolderNames, bar.ItemTypes, DefaultItemType); 
                  bar.Visible = bar.Enabled;
                  if (oldValue !=  bar.Enabled) {
                    bool hasDynamic = false;
                    foreach (OBDELIXCommandBarControl control in bar.Controls)
                      if (control is OBDELIXCommandBarAdvancedControl) { hasDynamic = true; break; }
                    if(!hasDynamic){ //Fixes issue with dynamic controls inside
                      // The net Left change is zero; these two writes run only when Enabled
                      // changed and the bar holds no advanced control.
                      bar.Left+=1;
                      bar.Left-=1;
                    }
                  }
                }
                // Control scanning runs for built-in bars too, not only custom ones.
                module.ScanOlExplorerControls(DefaultItemType, bar, bar.Controls);
              }
              catch { }
            }
        }
        if (events != null) events.DoExplorerFolderSwitch(explorerObj);
      }
      /// <summary>
      /// The handler and task panes are notified first, adapters get ExplorerClose and command bar
      /// state is saved. Then the helper leaves the explorer list, disconnects and disposes itself.
      /// </summary>
      internal void DoExplorerClose() {
        if (events != null) events.DoExplorerClose(explorerObj);
        if (module.CTPFactory != null)
          module.SynchronizePanes(explorerObj);
        OBDELIXCommandBar cmdBar;
        object[] param = new object[] {explorerObj};
        for (int j = 0; j < module.CommandBarsCount; j++)
          if (!(module.CommandBars(j) is OBDELIXOlInspectorCommandBar)) {
            cmdBar = module.CommandBars(j);
            if ((cmdBar.SupportedApps & module.HostType) == module.HostType)
              for (int k = 0; k < cmdBar.Controls.Count; k++)
                if (cmdBar.Controls[k] is OBDELIXCommandBarAdvancedControl) {
                  OBDELIXCommandBarAdvancedControl control = cmdBar.Controls[k] as OBDELIXCommandBarAdvancedControl;
                  if (control.ControlAdapter != null)
                    control.ControlAdapter.GetType().InvokeMember("ExplorerClose",
                      BindingFlags.InvokeMethod | BindingFlags.Instance | BindingFlags.NonPublic, 
                      null, control.ControlAdapter, param);
                }
          }
        module.SaveExplCommandBars();
        // Only a helper still in the list is disconnected and disposed, so a repeated close call
        // does nothing past the save.
        int indx = module.GetExplorerList().IndexOf(this);
        if (indx >= 0) {
          module.GetExplorerList().RemoveAt(indx);
          RemoveConnection();
          // When the last explorer closes, every inspector is closed. The loop relies on
          // DoInspectorClose removing entry 0 from the inspector list; without that it would not
          // end.
          if (module.GetExplorerList().Count == 0) {
              while (module.GetInspectorList().Count > 0){
                (module.GetInspectorList()[0] as OBDELIXAddinModule.OlInspectorEvents_BaseLogic).DoInspectorClose();
              }
          }
          // RemoveConnection has already released explorerObj and set it to null, so Dispose
          // releases only what is still held.
          Dispose();
        }
      }
    }

    #endregion

    #region OlExplorerEvents_SinkHelper
    [ClassInterface(ClassInterfaceType.None)]
    public partial class OlExplorerEvents_SinkHelper : OlExplorerEvents_BaseLogic, IExplorerEvents {
      /// <summary>
      /// Binds the shared explorer logic to the IExplorerEvents interface.
      /// </summary>
      public OlExplorerEvents_SinkHelper(OBDELIXAddinModule module) : base(module) {
      }
    }

    #endregion
  }

  #endregion
}
