// Outlook's event interfaces that the framework's sink helpers implement (OBDELIXAddinModule.6-.9),
// declared by the framework itself as in _MSOUtilsHelpers.cs. Each IID is the one the sink advises
// on; the members are those the sinks implement. A host (or its stand-in) raises an event by calling
// the member on each advised sink.
using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// The base application event set of six void members; the _10 and _11 interfaces below open
    /// with these same six in the same order.
    /// </summary>
    [ComImport]
    [GuidAttribute("0006304E-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IOutlookApplicationEvents
    {
        /// <summary>
        /// cancel is passed by reference, so a sink that sets it to true hands that back to the
        /// caller, and Outlook then does not send the item.
        /// </summary>
        void ItemSend(object item, ref bool cancel);
        void NewMail();
        void Reminder(object item);
        void OptionsPagesAdd(object pages);
        void Startup();
        void Quit();
    }

    /// <summary>
    /// Repeats the six base members, now declared to return int, and then adds the advanced-search
    /// and MAPI-logon events after them.
    /// </summary>
    [ComImport]
    [GuidAttribute("0006300E-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IOutlookApplicationEvents_10
    {
        int ItemSend(object item, ref bool cancel);
        int NewMail();
        int Reminder(object item);
        int OptionsPagesAdd(object pages);
        int Startup();
        int Quit();
        void AdvancedSearchComplete(object searchObject);
        void AdvancedSearchStopped(object searchObject);
        void MAPILogonComplete();
    }

    /// <summary>
    /// Extends the _10 set: its nine members come first, all declared to return int, followed by
    /// the new-mail, context-menu, item-load and folder-sharing events.
    /// </summary>
    [ComImport]
    [GuidAttribute("0006302C-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IOutlookApplicationEvents_11
    {
        int ItemSend(object item, ref bool cancel);
        int NewMail();
        int Reminder(object item);
        int OptionsPagesAdd(object pages);
        int Startup();
        int Quit();
        int AdvancedSearchComplete(object searchObject);
        int AdvancedSearchStopped(object searchObject);
        int MAPILogonComplete();
        /// <summary>
        /// Receives the entry IDs of the newly arrived items as one string rather than as item
        /// objects, so a sink opens each item by its ID itself.
        /// </summary>
        void NewMailEx(String entryIDCollection);
        /// <summary>
        /// Each context-menu event passes the command bar about to be shown together with the
        /// object it was opened on, so a sink can add controls to that bar first.
        /// </summary>
        int AttachmentContextMenuDisplay(object commandBar, object attachmentSelection);
        void FolderContextMenuDisplay(object commandBar, object folder);
        void StoreContextMenuDisplay(object commandBar, object store);
        void ShortcutContextMenuDisplay(object commandBar, object shortcut);
        void ViewContextMenuDisplay(object commandBar, object view);
        void ItemContextMenuDisplay(object commandBar, object selection);
        void ContextMenuClose(OBDELIXOlContextMenu contextMenu);
        void ItemLoad(object item);
        /// <summary>
        /// As with the other cancel parameters, setting cancel to true stops the sharing dialog for
        /// folderToShare.
        /// </summary>
        void BeforeFolderSharingDialog(object folderToShare, ref bool cancel);
    }

    /// <summary>
    /// Raised on the Explorers collection; explorer is the newly opened window, which a sink can
    /// then advise on with IExplorerEvents.
    /// </summary>
    [ComImport]
    [GuidAttribute("00063078-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IExplorersEvents
    {
        void NewExplorer(object explorer);
    }

    [ComImport]
    [GuidAttribute("0006304F-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IExplorerEvents
    {
        void Activate();
        void FolderSwitch();
        /// <summary>
        /// The Before events hand over the target folder or view with a cancel flag; setting it to
        /// true keeps the current one.
        /// </summary>
        void BeforeFolderSwitch(object newFolder, ref bool cancel);
        void ViewSwitch();
        void BeforeViewSwitch(object newView, ref bool cancel);
        void Deactivate();
        void SelectionChange();
        void Close();
    }

    /// <summary>
    /// Repeats IExplorerEvents' eight members in order with int returns, then adds the resize, move
    /// and clipboard events.
    /// </summary>
    [ComImport]
    [GuidAttribute("0006300F-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IExplorerEvents_10
    {
        int Activate();
        int FolderSwitch();
        int BeforeFolderSwitch(object newFolder, ref bool cancel);
        int ViewSwitch();
        int BeforeViewSwitch(object newView, ref bool cancel);
        int Deactivate();
        int SelectionChange();
        int Close();
        int BeforeMaximize(ref bool cancel);
        int BeforeMinimize(ref bool cancel);
        int BeforeMove(ref bool cancel);
        int BeforeSize(ref bool cancel);
        void BeforeItemCopy(ref bool cancel);
        void BeforeItemCut(ref bool cancel);
        void BeforeItemPaste(object clipboardContent, object folder, ref bool cancel);
    }

    /// <summary>
    /// OptionsPagesAdd here also passes the folder, because it serves a folder's Properties dialog
    /// rather than the application's Options dialog.
    /// </summary>
    [ComImport]
    [GuidAttribute("0006308C-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface INameSpaceEvents
    {
        void OptionsPagesAdd(object pages, object folder);
        void AutoDiscoverComplete();
    }

    [ComImport]
    [GuidAttribute("000630B2-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IRemindersEvents
    {
        void BeforeReminderShow(ref bool cancel);
        void ReminderAdd(object reminderObj);
        void ReminderChange(object reminderObj);
        void ReminderFire(object reminderObj);
        /// <summary>
        /// ReminderRemove passes no reminder, so a sink cannot tell from the call which one went.
        /// </summary>
        void ReminderRemove();
        void Snooze(object reminderObj);
    }
}
