/*
 * Exposes host application events to add-in code as ordinary .NET events on a designer component,
 * and raises them when other add-in code asks. Each event keeps its handlers in a private delegate
 * field, which its add and remove accessors update with Delegate.Combine and Delegate.Remove while
 * holding a lock on the instance. The internal Do methods do the raising. Each one returns at once
 * when its field is null; otherwise it builds any event-args object, calls the handler chain, and
 * copies cancel flags, page names or returned objects back to the caller. A handler exception is
 * wrapped by OBDELIXExternalException.Wrap and passed to AddinModule.DoError rather than escaping,
 * so callers see only that by-reference values stay as they came in and that object-returning
 * methods give null.
 */
namespace ObroVik.MSO {
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

	/// <summary>
	/// ComVisible(false) keeps the type out of COM type export. ToolboxItem(false) keeps it off the
	/// toolbox, while DesignTimeVisible(true) still lets it show in a designer once placed. The
	/// bitmap attribute looks up an Outlook.bmp resource relative to this type for the designer
	/// icon.
	/// </summary>
	[System.Runtime.InteropServices.ComVisibleAttribute(false)]
	[System.ComponentModel.ToolboxItem(false)]
	[System.ComponentModel.DesignTimeVisible(true)]
    [System.Drawing.ToolboxBitmapAttribute(typeof(OBDELIXOutlookAppEvents), "Outlook.bmp")]
    public class OBDELIXOutlookAppEvents : ObroVik.MSO.OBDELIXBaseAppEvents
    {
        /// <summary>
        /// One private multicast delegate field backs each public event below. A null value means
        /// no handler is attached, and every Do method checks for that before it raises.
        /// </summary>
        private ObroVik.MSO.OBDELIXOlItemSend_EventHandler itemSendEvent;
        /// <summary>
        /// Events that carry no data use the plain EventHandler type, and their Do methods raise
        /// them with the shared EventArgs.Empty instance.
        /// </summary>
        private EventHandler newMailEvent;
        private ObroVik.MSO.OBDELIXOlItem_EventHandler reminderEvent;
        private ObroVik.MSO.OBDELIXOlOptionPages_EventHandler optionPagesAddEvent;
        private ObroVik.MSO.OBDELIXOlBeforeOptionPageAdd_EventHandler beforeOptionPageAddEvent;
        private EventHandler startupEvent;
        private EventHandler quitEvent;
        private ObroVik.MSO.OBDELIXOlInspector_EventHandler newInspectorEvent;
        private ObroVik.MSO.OBDELIXOlInspector_EventHandler inspectorActivateEvent;
        private ObroVik.MSO.OBDELIXOlInspector_EventHandler inspectorAddCommandBarsEvent;
        private ObroVik.MSO.OBDELIXOlInspector_EventHandler inspectorDeactivateEvent;
        private ObroVik.MSO.OBDELIXOlInspector_EventHandler inspectorCloseEvent;
        private ObroVik.MSO.OBDELIXOlExplorer_EventHandler newExplorerEvent;
        private ObroVik.MSO.OBDELIXOlExplorer_EventHandler explorerActivateEvent;
        private ObroVik.MSO.OBDELIXOlExplorer_EventHandler explorerAddCommandBarsEvent;
        private ObroVik.MSO.OBDELIXOlExplorer_EventHandler explorerFolderSwitchEvent;
        private ObroVik.MSO.OBDELIXOlExplorer_EventHandler explorerCloseEvent;
        private ObroVik.MSO.OBDELIXOlExplorerBeforeFolderSwitch_EventHandler explorerBeforeFolderSwitchEvent;
        private ObroVik.MSO.OBDELIXOlExplorer_EventHandler explorerViewSwitchEvent;
        private ObroVik.MSO.OBDELIXOlExplorerBeforeViewSwitch_EventHandler explorerBeforeViewSwitchEvent;
        private ObroVik.MSO.OBDELIXOlExplorer_EventHandler explorerDeactivateEvent;
        private ObroVik.MSO.OBDELIXOlExplorer_EventHandler explorerSelectionChangeEvent;
        private ObroVik.MSO.OBDELIXOlNamespaceOptionPages_EventHandler namespaceOptionPagesAddEvent;
        private ObroVik.MSO.OBDELIXOlNamespaceBeforeOptionPageAdd_EventHandler namespaceBeforeOptionPageAddEvent;
        private EventHandler commandBarsUpdateEvent;
        private ObroVik.MSO.OBDELIXHostActiveObject_EventHandler advancedSearchCompleteEvent;
        private ObroVik.MSO.OBDELIXHostActiveObject_EventHandler advancedSearchStoppedEvent;
        private EventHandler mapiLogonCompleteEvent;
        /// <summary>
        /// The window and clipboard cancel events share one delegate type, so the handler signature
        /// cannot tell a maximize from a cut or a move; the event subscribed to is the only thing
        /// that tells them apart.
        /// </summary>
        private ObroVik.MSO.OBDELIXHostAction_EventHandler explorerBeforeMaximizeEvent;
        private ObroVik.MSO.OBDELIXHostAction_EventHandler explorerBeforeMinimizeEvent;
        private ObroVik.MSO.OBDELIXHostAction_EventHandler explorerBeforeMoveEvent;
        private ObroVik.MSO.OBDELIXHostAction_EventHandler explorerBeforeSizeEvent;
        private ObroVik.MSO.OBDELIXHostAction_EventHandler explorerBeforeItemCopyEvent;
        private ObroVik.MSO.OBDELIXHostAction_EventHandler explorerBeforeItemCutEvent;
        private ObroVik.MSO.OBDELIXOlExplorerBeforeItemPaste_EventHandler explorerBeforeItemPasteEvent;
        private ObroVik.MSO.OBDELIXHostAction_EventHandler inspectorBeforeMaximizeEvent;
        private ObroVik.MSO.OBDELIXHostAction_EventHandler inspectorBeforeMinimizeEvent;
        private ObroVik.MSO.OBDELIXHostAction_EventHandler inspectorBeforeMoveEvent;
        private ObroVik.MSO.OBDELIXHostAction_EventHandler inspectorBeforeSizeEvent;
        /// <summary>
        /// Unlike newMailEvent, this delegate type carries data, namely the identifier string that
        /// DoNewMailEx forwards.
        /// </summary>
        private ObroVik.MSO.OBDELIXOlNewMailEx_EventHandler newMailExEvent;
        private ObroVik.MSO.OBDELIXOlBeforeReminderShow_EventHandler beforeReminderShowEvent;
        private ObroVik.MSO.OBDELIXOlReminder_EventHandler reminderAddEvent;
        private ObroVik.MSO.OBDELIXOlReminder_EventHandler reminderChangeEvent;
        private ObroVik.MSO.OBDELIXOlReminder_EventHandler reminderFireEvent;
        private EventHandler reminderRemoveEvent;
        private ObroVik.MSO.OBDELIXOlReminder_EventHandler snoozeEvent;
        private ObroVik.MSO.OBDELIXOlContextMenu_EventHandler attachmentContextMenuDisplayEvent;
        private ObroVik.MSO.OBDELIXOlContextMenu_EventHandler folderContextMenuDisplayEvent;
        private ObroVik.MSO.OBDELIXOlContextMenu_EventHandler storeContextMenuDisplayEvent;
        private ObroVik.MSO.OBDELIXOlContextMenu_EventHandler shortcutContextMenuDisplayEvent;
        private ObroVik.MSO.OBDELIXOlContextMenu_EventHandler viewContextMenuDisplayEvent;
        private ObroVik.MSO.OBDELIXOlContextMenu_EventHandler itemContextMenuDisplayEvent;
        /// <summary>
        /// Backs ContextMenuClose, the one event whose payload is an OBDELIXOlContextMenu value
        /// rather than an object reference.
        /// </summary>
        private ObroVik.MSO.OBDELIXOlContextMenuClose_EventHandler contextMenuCloseEvent;
        private ObroVik.MSO.OBDELIXOlItem_EventHandler itemLoadEvent;
        private ObroVik.MSO.OBDELIXOlBeforeFolderSharingDialog_EventHandler beforeFolderSharingDialogEvent;
        private ObroVik.MSO.OBDELIXOlPageChange_EventHandler pageChangeEvent;
        private EventHandler autoDiscoverCompleteEvent;
        /// <summary>
        /// The four form-region fields back the only events whose Do methods return a value.
        /// Handlers supply an object through the args, and the caller gets it back.
        /// </summary>
        private ObroVik.MSO.OBDELIXOlGetFormRegionStorage_EventHandler getFormRegionStorageEvent;
        private ObroVik.MSO.OBDELIXOlBeforeFormRegionShow_EventHandler beforeFormRegionShowEvent;
        private ObroVik.MSO.OBDELIXOlGetFormRegionManifest_EventHandler getFormRegionManifestEvent;
        private ObroVik.MSO.OBDELIXOlGetFormRegionIcon_EventHandler getFormRegionIconEvent;
        /// <summary>
        /// Created by InitializeComponent, which both constructors call, so it is set by the time
        /// construction finishes.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Adding to the container before InitializeComponent sites the component there. A
        /// container such as System.ComponentModel.Container then disposes it when the container
        /// itself is disposed. A null container throws at the Add call, before InitializeComponent
        /// runs.
        /// </summary>
        public OBDELIXOutlookAppEvents(System.ComponentModel.IContainer container)
        {
            container.Add(this);
            this.InitializeComponent();
        }

        /// <summary>
        /// Used when the component is created directly in code, with no container to site it in. No
        /// container will dispose it, so the creator owns its lifetime.
        /// </summary>
        public OBDELIXOutlookAppEvents()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Both constructors reach this method, so anything added here applies to sited and unsited
        /// instances alike.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
        }

        /// <summary>
        /// Handlers get one OBDELIXOlItemSendEventArgs holding the item and the incoming cancel
        /// flag. DoItemSend copies the Cancel they leave back to its caller. These accessors show
        /// the pattern that every event in the class repeats.
        /// </summary>
        [DescriptionAttribute("Occurs whenever an item is sent, either by the user through an Inspector (before the inspector is closed, but after the user clicks the Send button) or when the Send method is used in a program.")]
        [CategoryAttribute("Application")]
        public event OBDELIXOlItemSend_EventHandler ItemSend
        {
            // Synchronized makes the accessor take a lock on this instance while it runs. Two
            // threads adding at once therefore cannot both read the old list and lose one handler
            // when writing back.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                // Delegate.Combine returns value itself when the field is null, and a new
                // invocation list otherwise. Adding the same handler twice puts it in the list
                // twice, so it runs twice per raise.
                this.itemSendEvent = (OBDELIXOlItemSend_EventHandler)System.Delegate.Combine(this.itemSendEvent, value);
            }
            // The remove accessor takes the same instance lock as add, so an add and a remove
            // cannot interleave on this field.
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                // Delegate.Remove drops the last matching entry and returns null once the list is
                // empty, which is how DoItemSend later sees that nobody listens. Removing a
                // handler that was never added leaves the field as it was.
                this.itemSendEvent = (OBDELIXOlItemSend_EventHandler)System.Delegate.Remove(this.itemSendEvent, value);
            }
        }

        /// <summary>
        /// Carries no data. DoNewMail raises it with EventArgs.Empty, so a handler that needs the
        /// new messages has to use NewMailEx instead.
        /// </summary>
        [DescriptionAttribute("Occurs when one or more new e-mail messages are received in the Inbox.")]
        [CategoryAttribute("Application")]
        public event System.EventHandler NewMail
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.newMailEvent = (System.EventHandler)System.Delegate.Combine(this.newMailEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.newMailEvent = (System.EventHandler)System.Delegate.Remove(this.newMailEvent, value);
            }
        }

        /// <summary>
        /// Handlers receive the item directly as an argument, with no event-args wrapper. Nothing
        /// they do is read back by DoReminder.
        /// </summary>
        [DescriptionAttribute("Occurs immediately before a reminder is displayed.")]
        [CategoryAttribute("Application")]
        public event ObroVik.MSO.OBDELIXOlItem_EventHandler Reminder
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.reminderEvent = (ObroVik.MSO.OBDELIXOlItem_EventHandler)System.Delegate.Combine(this.reminderEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.reminderEvent = (ObroVik.MSO.OBDELIXOlItem_EventHandler)System.Delegate.Remove(this.reminderEvent, value);
            }
        }

        /// <summary>
        /// Handlers get the pages collection object from DoOptionPagesAdd. Nothing is copied back,
        /// so any effect has to go through the object they receive.
        /// </summary>
        [DescriptionAttribute("Occurs when Outlook updates its option page collection.")]
        [CategoryAttribute("Application")]
        public event ObroVik.MSO.OBDELIXOlOptionPages_EventHandler OptionPagesAdd
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.optionPagesAddEvent = (ObroVik.MSO.OBDELIXOlOptionPages_EventHandler)System.Delegate.Combine(this.optionPagesAddEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.optionPagesAddEvent = (ObroVik.MSO.OBDELIXOlOptionPages_EventHandler)System.Delegate.Remove(this.optionPagesAddEvent, value);
            }
        }

        /// <summary>
        /// Handlers can veto a page through Cancel on OBDELIXOptionPageAddEventArgs. The value is
        /// written back through DoBeforeOptionPageAdd.
        /// </summary>
        [DescriptionAttribute("Occurs before a new option page is added to the collection of Outlook option pages.")]
        [CategoryAttribute("Application")]
        public event ObroVik.MSO.OBDELIXOlBeforeOptionPageAdd_EventHandler BeforeOptionPageAdd
        {
            // Shares OBDELIXOptionPageAddEventArgs with NamespaceBeforeOptionPageAdd, but handlers
            // here get no folder argument, only the page and the cancel flag.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.beforeOptionPageAddEvent = (ObroVik.MSO.OBDELIXOlBeforeOptionPageAdd_EventHandler)System.Delegate.Combine(this.beforeOptionPageAddEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.beforeOptionPageAddEvent = (ObroVik.MSO.OBDELIXOlBeforeOptionPageAdd_EventHandler)System.Delegate.Remove(this.beforeOptionPageAddEvent, value);
            }
        }

        /// <summary>
        /// Raised by DoStartup with EventArgs.Empty. If a handler throws, the exception is reported
        /// through AddinModule.DoError and the handlers after it in the list do not run.
        /// </summary>
        [DescriptionAttribute("Occurs when Microsoft Outlook is starting, but after all add-in programs have been loaded.")]
        [CategoryAttribute("Application")]
        public event System.EventHandler Startup
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.startupEvent = (System.EventHandler)System.Delegate.Combine(this.startupEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.startupEvent = (System.EventHandler)System.Delegate.Remove(this.startupEvent, value);
            }
        }

        /// <summary>
        /// Raised by DoQuit. As with every event here, the raising call returns normally even when
        /// a handler throws, so the caller's shutdown sequence continues.
        /// </summary>
        [DescriptionAttribute("Occurs when Microsoft Outlook begins to close.")]
        [CategoryAttribute("Application")]
        public event System.EventHandler Quit
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.quitEvent = (System.EventHandler)System.Delegate.Combine(this.quitEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.quitEvent = (System.EventHandler)System.Delegate.Remove(this.quitEvent, value);
            }
        }

        /// <summary>
        /// Inspector events pass the inspector object and a folder name string as two separate
        /// arguments rather than inside an event-args object. The category string puts this one in
        /// an Inspectors group in the property grid, apart from the Inspector group used by the
        /// events after it.
        /// </summary>
        [DescriptionAttribute("Occurs whenever a new inspector window is opened, either as a result of user action or through program code.")]
        [CategoryAttribute("Inspectors")]
        public event ObroVik.MSO.OBDELIXOlInspector_EventHandler NewInspector
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.newInspectorEvent = (ObroVik.MSO.OBDELIXOlInspector_EventHandler)System.Delegate.Combine(this.newInspectorEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.newInspectorEvent = (ObroVik.MSO.OBDELIXOlInspector_EventHandler)System.Delegate.Remove(this.newInspectorEvent, value);
            }
        }

        /// <summary>
        /// Handlers get the same inspector and folder-name pair as NewInspector, supplied by
        /// DoInspectorActivate. Nothing returns from them.
        /// </summary>
        [DescriptionAttribute("Occurs when an inspector becomes the active window, either as a result of user action or through program code.")]
        [CategoryAttribute("Inspector")]
        public event ObroVik.MSO.OBDELIXOlInspector_EventHandler InspectorActivate
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.inspectorActivateEvent = (ObroVik.MSO.OBDELIXOlInspector_EventHandler)System.Delegate.Combine(this.inspectorActivateEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.inspectorActivateEvent = (ObroVik.MSO.OBDELIXOlInspector_EventHandler)System.Delegate.Remove(this.inspectorActivateEvent, value);
            }
        }

        /// <summary>
        /// Raised only when DoInspectorAddCommandBars is called. Handlers receive the inspector and
        /// folder name, and can act on the inspector object before the command bars are added.
        /// </summary>
        [DescriptionAttribute("Occurs before ObroVik adds command bars to the active inspector.")]
        [CategoryAttribute("Inspector")]
        public event ObroVik.MSO.OBDELIXOlInspector_EventHandler InspectorAddCommandBars
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.inspectorAddCommandBarsEvent = (ObroVik.MSO.OBDELIXOlInspector_EventHandler)System.Delegate.Combine(this.inspectorAddCommandBarsEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.inspectorAddCommandBarsEvent = (ObroVik.MSO.OBDELIXOlInspector_EventHandler)System.Delegate.Remove(this.inspectorAddCommandBarsEvent, value);
            }
        }

        /// <summary>
        /// Counterpart of InspectorActivate, with the same two arguments, raised from
        /// DoInspectorDeactivate.
        /// </summary>
        [DescriptionAttribute("Occurs when an inspector stops being the active window, either as a result of user action or through program code.")]
        [CategoryAttribute("Inspector")]
        public event ObroVik.MSO.OBDELIXOlInspector_EventHandler InspectorDeactivate
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.inspectorDeactivateEvent = (ObroVik.MSO.OBDELIXOlInspector_EventHandler)System.Delegate.Combine(this.inspectorDeactivateEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.inspectorDeactivateEvent = (ObroVik.MSO.OBDELIXOlInspector_EventHandler)System.Delegate.Remove(this.inspectorDeactivateEvent, value);
            }
        }

        /// <summary>
        /// Handlers get the inspector and its folder name from DoInspectorClose. These are the only
        /// two values they receive about the closing window.
        /// </summary>
        [DescriptionAttribute("Occurs when the inspector associated with a Microsoft Outlook item is being closed.")]
        [CategoryAttribute("Inspector")]
        public event ObroVik.MSO.OBDELIXOlInspector_EventHandler InspectorClose
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.inspectorCloseEvent = (ObroVik.MSO.OBDELIXOlInspector_EventHandler)System.Delegate.Combine(this.inspectorCloseEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.inspectorCloseEvent = (ObroVik.MSO.OBDELIXOlInspector_EventHandler)System.Delegate.Remove(this.inspectorCloseEvent, value);
            }
        }

        /// <summary>
        /// Explorer events without a cancel option pass only the explorer object, with no folder
        /// name, unlike the inspector events above.
        /// </summary>
        [DescriptionAttribute("Occurs whenever a new explorer window is opened, either as a result of user action or through program code.")]
        [CategoryAttribute("Explorers")]
        public event ObroVik.MSO.OBDELIXOlExplorer_EventHandler NewExplorer
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.newExplorerEvent = (ObroVik.MSO.OBDELIXOlExplorer_EventHandler)System.Delegate.Combine(this.newExplorerEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.newExplorerEvent = (ObroVik.MSO.OBDELIXOlExplorer_EventHandler)System.Delegate.Remove(this.newExplorerEvent, value);
            }
        }

        /// <summary>
        /// Raised by DoExplorerActivate with the explorer that became active. No value is read
        /// back.
        /// </summary>
        [DescriptionAttribute("Occurs when an explorer becomes the active window, either as a result of user action or through program code.")]
        [CategoryAttribute("Explorer")]
        public event ObroVik.MSO.OBDELIXOlExplorer_EventHandler ExplorerActivate
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.explorerActivateEvent = (ObroVik.MSO.OBDELIXOlExplorer_EventHandler)System.Delegate.Combine(this.explorerActivateEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.explorerActivateEvent = (ObroVik.MSO.OBDELIXOlExplorer_EventHandler)System.Delegate.Remove(this.explorerActivateEvent, value);
            }
        }

        /// <summary>
        /// Raised only when DoExplorerAddCommandBars is called. Handlers work on the explorer
        /// object they are given.
        /// </summary>
        [DescriptionAttribute("Occurs before ObroVik adds command bars to the active explorer.")]
        [CategoryAttribute("Explorer")]
        public event ObroVik.MSO.OBDELIXOlExplorer_EventHandler ExplorerAddCommandBars
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.explorerAddCommandBarsEvent = (ObroVik.MSO.OBDELIXOlExplorer_EventHandler)System.Delegate.Combine(this.explorerAddCommandBarsEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.explorerAddCommandBarsEvent = (ObroVik.MSO.OBDELIXOlExplorer_EventHandler)System.Delegate.Remove(this.explorerAddCommandBarsEvent, value);
            }
        }

        /// <summary>
        /// Fires after the switch, so it cannot be cancelled. Use ExplorerBeforeFolderSwitch to
        /// veto a switch.
        /// </summary>
        [DescriptionAttribute("Occurs when the explorer goes to a new folder, either as a result of user action or through program code.")]
        [CategoryAttribute("Explorer")]
        public event ObroVik.MSO.OBDELIXOlExplorer_EventHandler ExplorerFolderSwitch
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.explorerFolderSwitchEvent = (ObroVik.MSO.OBDELIXOlExplorer_EventHandler)System.Delegate.Combine(this.explorerFolderSwitchEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.explorerFolderSwitchEvent = (ObroVik.MSO.OBDELIXOlExplorer_EventHandler)System.Delegate.Remove(this.explorerFolderSwitchEvent, value);
            }
        }

        /// <summary>
        /// Handlers get the closing explorer from DoExplorerClose. Whatever they do with it must
        /// finish inside the handler, because nothing is returned.
        /// </summary>
        [DescriptionAttribute("Occurs when when an explorer is being closed.")]
        [CategoryAttribute("Explorer")]
        public event ObroVik.MSO.OBDELIXOlExplorer_EventHandler ExplorerClose
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.explorerCloseEvent = (ObroVik.MSO.OBDELIXOlExplorer_EventHandler)System.Delegate.Combine(this.explorerCloseEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.explorerCloseEvent = (ObroVik.MSO.OBDELIXOlExplorer_EventHandler)System.Delegate.Remove(this.explorerCloseEvent, value);
            }
        }

        /// <summary>
        /// Cancelable. Handlers get an args object with the explorer, the target folder and the
        /// incoming cancel flag, and DoExplorerBeforeFolderSwitch copies its final Cancel back.
        /// </summary>
        [DescriptionAttribute("Occurs before the explorer goes to a new folder, either as a result of user action or through program code.")]
        [CategoryAttribute("Explorer")]
        public event ObroVik.MSO.OBDELIXOlExplorerBeforeFolderSwitch_EventHandler ExplorerBeforeFolderSwitch
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.explorerBeforeFolderSwitchEvent = (ObroVik.MSO.OBDELIXOlExplorerBeforeFolderSwitch_EventHandler)System.Delegate.Combine(this.explorerBeforeFolderSwitchEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.explorerBeforeFolderSwitchEvent = (ObroVik.MSO.OBDELIXOlExplorerBeforeFolderSwitch_EventHandler)System.Delegate.Remove(this.explorerBeforeFolderSwitchEvent, value);
            }
        }

        /// <summary>
        /// Fires after the view has changed, with only the explorer. ExplorerBeforeViewSwitch is
        /// the one that can veto.
        /// </summary>
        [DescriptionAttribute("Occurs when the view in the explorer changes, either as a result of user action or through program code.")]
        [CategoryAttribute("Explorer")]
        public event ObroVik.MSO.OBDELIXOlExplorer_EventHandler ExplorerViewSwitch
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.explorerViewSwitchEvent = (ObroVik.MSO.OBDELIXOlExplorer_EventHandler)System.Delegate.Combine(this.explorerViewSwitchEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.explorerViewSwitchEvent = (ObroVik.MSO.OBDELIXOlExplorer_EventHandler)System.Delegate.Remove(this.explorerViewSwitchEvent, value);
            }
        }

        /// <summary>
        /// Cancelable. The args carry the explorer, the new view and the incoming flag, and the
        /// last Cancel value set by the handlers is written back by DoExplorerBeforeViewSwitch.
        /// </summary>
        [DescriptionAttribute("Occurs before the explorer changes to a new view, either as a result of user action or through program code.")]
        [CategoryAttribute("Explorer")]
        public event ObroVik.MSO.OBDELIXOlExplorerBeforeViewSwitch_EventHandler ExplorerBeforeViewSwitch
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.explorerBeforeViewSwitchEvent = (ObroVik.MSO.OBDELIXOlExplorerBeforeViewSwitch_EventHandler)System.Delegate.Combine(this.explorerBeforeViewSwitchEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.explorerBeforeViewSwitchEvent = (ObroVik.MSO.OBDELIXOlExplorerBeforeViewSwitch_EventHandler)System.Delegate.Remove(this.explorerBeforeViewSwitchEvent, value);
            }
        }

        /// <summary>
        /// Counterpart of ExplorerActivate, raised by DoExplorerDeactivate with the explorer
        /// object.
        /// </summary>
        [DescriptionAttribute("Occurs when an explorer stops being the active window, either as a result of user action or through program code.")]
        [CategoryAttribute("Explorer")]
        public event ObroVik.MSO.OBDELIXOlExplorer_EventHandler ExplorerDeactivate
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.explorerDeactivateEvent = (ObroVik.MSO.OBDELIXOlExplorer_EventHandler)System.Delegate.Combine(this.explorerDeactivateEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.explorerDeactivateEvent = (ObroVik.MSO.OBDELIXOlExplorer_EventHandler)System.Delegate.Remove(this.explorerDeactivateEvent, value);
            }
        }

        /// <summary>
        /// Handlers get the explorer only. Reading the new selection is left to them through that
        /// object.
        /// </summary>
        [DescriptionAttribute("Occurs when the user switches to a different item in a folder using the user interface (UI) or programmatically.")]
        [CategoryAttribute("Explorer")]
        public event ObroVik.MSO.OBDELIXOlExplorer_EventHandler ExplorerSelectionChange
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.explorerSelectionChangeEvent = (ObroVik.MSO.OBDELIXOlExplorer_EventHandler)System.Delegate.Combine(this.explorerSelectionChangeEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.explorerSelectionChangeEvent = (ObroVik.MSO.OBDELIXOlExplorer_EventHandler)System.Delegate.Remove(this.explorerSelectionChangeEvent, value);
            }
        }

        /// <summary>
        /// Handlers receive the pages collection and the folder it belongs to as two plain object
        /// arguments, with nothing read back.
        /// </summary>
        [DescriptionAttribute("Occurs when Outlook updates the option pages collections of folders.")]
        [CategoryAttribute("Namespace")]
        public event ObroVik.MSO.OBDELIXOlNamespaceOptionPages_EventHandler NamespaceOptionPagesAdd
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.namespaceOptionPagesAddEvent = (ObroVik.MSO.OBDELIXOlNamespaceOptionPages_EventHandler)System.Delegate.Combine(this.namespaceOptionPagesAddEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.namespaceOptionPagesAddEvent = (ObroVik.MSO.OBDELIXOlNamespaceOptionPages_EventHandler)System.Delegate.Remove(this.namespaceOptionPagesAddEvent, value);
            }
        }

        /// <summary>
        /// The folder arrives as a separate argument, and an OBDELIXOptionPageAddEventArgs carries
        /// the page and Cancel. DoNamespaceBeforeOptionPageAdd writes Cancel back.
        /// </summary>
        [DescriptionAttribute("Occurs before a new option page is added to the collection of Outlook option pages.")]
        [CategoryAttribute("Namespace")]
        public event ObroVik.MSO.OBDELIXOlNamespaceBeforeOptionPageAdd_EventHandler NamespaceBeforeOptionPageAdd
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.namespaceBeforeOptionPageAddEvent = (ObroVik.MSO.OBDELIXOlNamespaceBeforeOptionPageAdd_EventHandler)System.Delegate.Combine(this.namespaceBeforeOptionPageAddEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.namespaceBeforeOptionPageAddEvent = (ObroVik.MSO.OBDELIXOlNamespaceBeforeOptionPageAdd_EventHandler)System.Delegate.Remove(this.namespaceBeforeOptionPageAddEvent, value);
            }
        }

        /// <summary>
        /// Carries no data. DoCommandBarsUpdate raises it with EventArgs.Empty, so handlers must
        /// look up whatever command bars they care about themselves.
        /// </summary>
        [DescriptionAttribute("Occurs when Outlook updates its command bars.")]
        [CategoryAttribute("Command Bars")]
        public event System.EventHandler CommandBarsUpdate
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.commandBarsUpdateEvent = (System.EventHandler)System.Delegate.Combine(this.commandBarsUpdateEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.commandBarsUpdateEvent = (System.EventHandler)System.Delegate.Remove(this.commandBarsUpdateEvent, value);
            }
        }

        /// <summary>
        /// Handlers receive the finished search object as a plain object argument, from
        /// DoAdvancedSearchComplete.
        /// </summary>
        [DescriptionAttribute("Occurs when the AdvancedSearch method has completed.")]
        [CategoryAttribute("Application")]
        public event ObroVik.MSO.OBDELIXHostActiveObject_EventHandler AdvancedSearchComplete
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.advancedSearchCompleteEvent = (ObroVik.MSO.OBDELIXHostActiveObject_EventHandler)System.Delegate.Combine(this.advancedSearchCompleteEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.advancedSearchCompleteEvent = (ObroVik.MSO.OBDELIXHostActiveObject_EventHandler)System.Delegate.Remove(this.advancedSearchCompleteEvent, value);
            }
        }

        /// <summary>
        /// Same delegate type and argument as AdvancedSearchComplete, raised by
        /// DoAdvancedSearchStopped for a stopped search.
        /// </summary>
        [DescriptionAttribute("Occurs when a specified Search object's Stop method has been executed.")]
        [CategoryAttribute("Application")]
        public event ObroVik.MSO.OBDELIXHostActiveObject_EventHandler AdvancedSearchStopped
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.advancedSearchStoppedEvent = (ObroVik.MSO.OBDELIXHostActiveObject_EventHandler)System.Delegate.Combine(this.advancedSearchStoppedEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.advancedSearchStoppedEvent = (ObroVik.MSO.OBDELIXHostActiveObject_EventHandler)System.Delegate.Remove(this.advancedSearchStoppedEvent, value);
            }
        }

        /// <summary>
        /// Raised with EventArgs.Empty by DoMAPILogonComplete. No details of the logon reach
        /// handlers.
        /// </summary>
        [DescriptionAttribute("Occurs after the user has logged onto the system.")]
        [CategoryAttribute("Application")]
        public event System.EventHandler MAPILogonComplete
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.mapiLogonCompleteEvent = (System.EventHandler)System.Delegate.Combine(this.mapiLogonCompleteEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.mapiLogonCompleteEvent = (System.EventHandler)System.Delegate.Remove(this.mapiLogonCompleteEvent, value);
            }
        }

        /// <summary>
        /// These window cancel events carry only a cancel flag in OBDELIXHostActionEventArgs. The
        /// args name no window or item, so handlers decide from their own state whether to cancel.
        /// </summary>
        [DescriptionAttribute("Occurs when an Explorer is maximized by the user. This event can be cancelled after it has started.")]
        [CategoryAttribute("Explorer")]
        public event ObroVik.MSO.OBDELIXHostAction_EventHandler ExplorerBeforeMaximize
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.explorerBeforeMaximizeEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Combine(this.explorerBeforeMaximizeEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.explorerBeforeMaximizeEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Remove(this.explorerBeforeMaximizeEvent, value);
            }
        }

        /// <summary>
        /// Same OBDELIXHostActionEventArgs pattern as ExplorerBeforeMaximize. Setting Cancel is
        /// copied back by DoExplorerBeforeMinimize.
        /// </summary>
        [DescriptionAttribute("Occurs when the active Explorer is minimized by the user. This event can be cancelled after it has started.")]
        [CategoryAttribute("Explorer")]
        public event ObroVik.MSO.OBDELIXHostAction_EventHandler ExplorerBeforeMinimize
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.explorerBeforeMinimizeEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Combine(this.explorerBeforeMinimizeEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.explorerBeforeMinimizeEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Remove(this.explorerBeforeMinimizeEvent, value);
            }
        }

        /// <summary>
        /// Raised by DoExplorerBeforeMove with only the incoming cancel flag wrapped in the args.
        /// </summary>
        [DescriptionAttribute("Occurs when the Explorer is moved by the user. This event can be cancelled after it has started.")]
        [CategoryAttribute("Explorer")]
        public event ObroVik.MSO.OBDELIXHostAction_EventHandler ExplorerBeforeMove
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.explorerBeforeMoveEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Combine(this.explorerBeforeMoveEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.explorerBeforeMoveEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Remove(this.explorerBeforeMoveEvent, value);
            }
        }

        /// <summary>
        /// Raised by DoExplorerBeforeSize. As with the other window events, the final Cancel after
        /// all handlers is what the caller gets back.
        /// </summary>
        [DescriptionAttribute("Occurs when the user sizes the current Explorer. This event can be cancelled after it has started.")]
        [CategoryAttribute("Explorer")]
        public event ObroVik.MSO.OBDELIXHostAction_EventHandler ExplorerBeforeSize
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.explorerBeforeSizeEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Combine(this.explorerBeforeSizeEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.explorerBeforeSizeEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Remove(this.explorerBeforeSizeEvent, value);
            }
        }

        /// <summary>
        /// Uses the flag-only args too, so handlers are not told which items are being copied.
        /// </summary>
        [DescriptionAttribute("Occurs when an item is copied. This event can be cancelled after it has started.")]
        [CategoryAttribute("Explorer")]
        public event ObroVik.MSO.OBDELIXHostAction_EventHandler ExplorerBeforeItemCopy
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.explorerBeforeItemCopyEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Combine(this.explorerBeforeItemCopyEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.explorerBeforeItemCopyEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Remove(this.explorerBeforeItemCopyEvent, value);
            }
        }

        /// <summary>
        /// Flag-only args, raised by DoExplorerBeforeItemCut, with Cancel copied back on success.
        /// </summary>
        [DescriptionAttribute("Occurs when an item is cut from a folder. This method can be cancelled after it has started.")]
        [CategoryAttribute("Explorer")]
        public event ObroVik.MSO.OBDELIXHostAction_EventHandler ExplorerBeforeItemCut
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.explorerBeforeItemCutEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Combine(this.explorerBeforeItemCutEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.explorerBeforeItemCutEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Remove(this.explorerBeforeItemCutEvent, value);
            }
        }

        /// <summary>
        /// Unlike copy and cut, paste args carry the clipboard content and the target folder along
        /// with the incoming cancel flag.
        /// </summary>
        [DescriptionAttribute("Occurs when a Microsoft Outlook item is pasted. This event can be cancelled after it has started.")]
        [CategoryAttribute("Explorer")]
        public event ObroVik.MSO.OBDELIXOlExplorerBeforeItemPaste_EventHandler ExplorerBeforeItemPaste
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.explorerBeforeItemPasteEvent = (ObroVik.MSO.OBDELIXOlExplorerBeforeItemPaste_EventHandler)System.Delegate.Combine(this.explorerBeforeItemPasteEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.explorerBeforeItemPasteEvent = (ObroVik.MSO.OBDELIXOlExplorerBeforeItemPaste_EventHandler)System.Delegate.Remove(this.explorerBeforeItemPasteEvent, value);
            }
        }

        /// <summary>
        /// Inspector counterpart of ExplorerBeforeMaximize, using the same flag-only args, raised
        /// by DoInspectorBeforeMaximize.
        /// </summary>
        [DescriptionAttribute("Occurs when an Inspector is maximized by the user. This event can be cancelled after it has started.")]
        [CategoryAttribute("Inspector")]
        public event ObroVik.MSO.OBDELIXHostAction_EventHandler InspectorBeforeMaximize
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.inspectorBeforeMaximizeEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Combine(this.inspectorBeforeMaximizeEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.inspectorBeforeMaximizeEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Remove(this.inspectorBeforeMaximizeEvent, value);
            }
        }

        /// <summary>
        /// Flag-only args from DoInspectorBeforeMinimize. A true Cancel after all handlers reaches
        /// the caller.
        /// </summary>
        [DescriptionAttribute("Occurs when the active Inspector is minimized by the user. This event can be cancelled after it has started.")]
        [CategoryAttribute("Inspector")]
        public event ObroVik.MSO.OBDELIXHostAction_EventHandler InspectorBeforeMinimize
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.inspectorBeforeMinimizeEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Combine(this.inspectorBeforeMinimizeEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.inspectorBeforeMinimizeEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Remove(this.inspectorBeforeMinimizeEvent, value);
            }
        }

        /// <summary>
        /// Raised by DoInspectorBeforeMove with the same cancel-only args as the explorer move
        /// event.
        /// </summary>
        [DescriptionAttribute("Occurs when the Inspector is moved by the user. This event can be cancelled after it has started.")]
        [CategoryAttribute("Inspector")]
        public event ObroVik.MSO.OBDELIXHostAction_EventHandler InspectorBeforeMove
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.inspectorBeforeMoveEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Combine(this.inspectorBeforeMoveEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.inspectorBeforeMoveEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Remove(this.inspectorBeforeMoveEvent, value);
            }
        }

        /// <summary>
        /// Raised by DoInspectorBeforeSize. The caller's flag is overwritten only if every handler
        /// returns normally.
        /// </summary>
        [DescriptionAttribute("Occurs when the user sizes the current Inspector. This event can be cancelled after it has started.")]
        [CategoryAttribute("Inspector")]
        public event ObroVik.MSO.OBDELIXHostAction_EventHandler InspectorBeforeSize
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.inspectorBeforeSizeEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Combine(this.inspectorBeforeSizeEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.inspectorBeforeSizeEvent = (ObroVik.MSO.OBDELIXHostAction_EventHandler)System.Delegate.Remove(this.inspectorBeforeSizeEvent, value);
            }
        }

        /// <summary>
        /// Handlers get one string of entry identifiers from DoNewMailEx, not a list, so splitting
        /// it into single identifiers is up to them.
        /// </summary>
        [DescriptionAttribute("Occurs when one or more new items are received in the Inbox.")]
        [CategoryAttribute("Application")]
        public event ObroVik.MSO.OBDELIXOlNewMailEx_EventHandler NewMailEx
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.newMailExEvent = (ObroVik.MSO.OBDELIXOlNewMailEx_EventHandler)System.Delegate.Combine(this.newMailExEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.newMailExEvent = (ObroVik.MSO.OBDELIXOlNewMailEx_EventHandler)System.Delegate.Remove(this.newMailExEvent, value);
            }
        }

        /// <summary>
        /// Cancel on OBDELIXCancelEventArgs decides whether the reminder dialog is shown. See
        /// DoBeforeReminderShow for how the value is seeded.
        /// </summary>
        [DescriptionAttribute("Occurs before the Reminder dialog box is displayed.")]
        [CategoryAttribute("Reminders")]
        public event ObroVik.MSO.OBDELIXOlBeforeReminderShow_EventHandler BeforeReminderShow
        {
            // Unlike the other cancelable events, the incoming flag is not seeded into these args,
            // so handlers start from the args type's own Cancel default.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.beforeReminderShowEvent = (ObroVik.MSO.OBDELIXOlBeforeReminderShow_EventHandler)System.Delegate.Combine(this.beforeReminderShowEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.beforeReminderShowEvent = (ObroVik.MSO.OBDELIXOlBeforeReminderShow_EventHandler)System.Delegate.Remove(this.beforeReminderShowEvent, value);
            }
        }

        /// <summary>
        /// Handlers receive the added reminder as a plain object from DoReminderAdd.
        /// </summary>
        [DescriptionAttribute("Occurs after a reminder is added.")]
        [CategoryAttribute("Reminders")]
        public event ObroVik.MSO.OBDELIXOlReminder_EventHandler ReminderAdd
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.reminderAddEvent = (ObroVik.MSO.OBDELIXOlReminder_EventHandler)System.Delegate.Combine(this.reminderAddEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.reminderAddEvent = (ObroVik.MSO.OBDELIXOlReminder_EventHandler)System.Delegate.Remove(this.reminderAddEvent, value);
            }
        }

        /// <summary>
        /// Raised by DoReminderChange with the modified reminder object. No value is read back.
        /// </summary>
        [DescriptionAttribute("Occurs after a reminder has been modified.")]
        [CategoryAttribute("Reminders")]
        public event ObroVik.MSO.OBDELIXOlReminder_EventHandler ReminderChange
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.reminderChangeEvent = (ObroVik.MSO.OBDELIXOlReminder_EventHandler)System.Delegate.Combine(this.reminderChangeEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.reminderChangeEvent = (ObroVik.MSO.OBDELIXOlReminder_EventHandler)System.Delegate.Remove(this.reminderChangeEvent, value);
            }
        }

        /// <summary>
        /// Raised by DoReminderFire with the reminder object. There is no cancel flag, so handlers
        /// cannot stop it here.
        /// </summary>
        [DescriptionAttribute("Occurs before the reminder is executed.")]
        [CategoryAttribute("Reminders")]
        public event ObroVik.MSO.OBDELIXOlReminder_EventHandler ReminderFire
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.reminderFireEvent = (ObroVik.MSO.OBDELIXOlReminder_EventHandler)System.Delegate.Combine(this.reminderFireEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.reminderFireEvent = (ObroVik.MSO.OBDELIXOlReminder_EventHandler)System.Delegate.Remove(this.reminderFireEvent, value);
            }
        }

        /// <summary>
        /// Carries no data, unlike the other reminder events. Handlers are not told which reminder
        /// was removed.
        /// </summary>
        [DescriptionAttribute("Occurs when a Reminder object has been removed from the collection.")]
        [CategoryAttribute("Reminders")]
        public event System.EventHandler ReminderRemove
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.reminderRemoveEvent = (System.EventHandler)System.Delegate.Combine(this.reminderRemoveEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.reminderRemoveEvent = (System.EventHandler)System.Delegate.Remove(this.reminderRemoveEvent, value);
            }
        }

        /// <summary>
        /// Raised by DoSnooze with the reminder object. Nothing from the handler is copied back.
        /// </summary>
        [DescriptionAttribute("Occurs when a reminder is dismissed using the Snooze button.")]
        [CategoryAttribute("Reminders")]
        public event ObroVik.MSO.OBDELIXOlReminder_EventHandler Snooze
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.snoozeEvent = (ObroVik.MSO.OBDELIXOlReminder_EventHandler)System.Delegate.Combine(this.snoozeEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.snoozeEvent = (ObroVik.MSO.OBDELIXOlReminder_EventHandler)System.Delegate.Remove(this.snoozeEvent, value);
            }
        }

        /// <summary>
        /// Context-menu display events pass two objects: the menu's command bar first, then what
        /// the menu was opened on, here the attachment selection.
        /// </summary>
        [DescriptionAttribute("Occurs before a context menu is displayed for a collection of attachments (Outlook 2007).")]
        [CategoryAttribute("Application")]
        public event ObroVik.MSO.OBDELIXOlContextMenu_EventHandler AttachmentContextMenuDisplay
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.attachmentContextMenuDisplayEvent = (ObroVik.MSO.OBDELIXOlContextMenu_EventHandler)System.Delegate.Combine(this.attachmentContextMenuDisplayEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.attachmentContextMenuDisplayEvent = (ObroVik.MSO.OBDELIXOlContextMenu_EventHandler)System.Delegate.Remove(this.attachmentContextMenuDisplayEvent, value);
            }
        }

        /// <summary>
        /// Same two-argument form, with the folder as the second argument, raised by
        /// DoFolderContextMenuDisplay.
        /// </summary>
        [DescriptionAttribute("Occurs before a context menu is displayed for a folder (Outlook 2007).")]
        [CategoryAttribute("Application")]
        public event ObroVik.MSO.OBDELIXOlContextMenu_EventHandler FolderContextMenuDisplay
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.folderContextMenuDisplayEvent = (ObroVik.MSO.OBDELIXOlContextMenu_EventHandler)System.Delegate.Combine(this.folderContextMenuDisplayEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.folderContextMenuDisplayEvent = (ObroVik.MSO.OBDELIXOlContextMenu_EventHandler)System.Delegate.Remove(this.folderContextMenuDisplayEvent, value);
            }
        }

        /// <summary>
        /// Second argument is the store, supplied by DoStoreContextMenuDisplay.
        /// </summary>
        [DescriptionAttribute("Occurs before a context menu is displayed for a store (Outlook 2007).")]
        [CategoryAttribute("Application")]
        public event ObroVik.MSO.OBDELIXOlContextMenu_EventHandler StoreContextMenuDisplay
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.storeContextMenuDisplayEvent = (ObroVik.MSO.OBDELIXOlContextMenu_EventHandler)System.Delegate.Combine(this.storeContextMenuDisplayEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.storeContextMenuDisplayEvent = (ObroVik.MSO.OBDELIXOlContextMenu_EventHandler)System.Delegate.Remove(this.storeContextMenuDisplayEvent, value);
            }
        }

        /// <summary>
        /// Second argument is the shortcut, supplied by DoShortcutContextMenuDisplay.
        /// </summary>
        [DescriptionAttribute("Occurs before a context menu is displayed for a shortcut (Outlook 2007).")]
        [CategoryAttribute("Application")]
        public event ObroVik.MSO.OBDELIXOlContextMenu_EventHandler ShortcutContextMenuDisplay
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.shortcutContextMenuDisplayEvent = (ObroVik.MSO.OBDELIXOlContextMenu_EventHandler)System.Delegate.Combine(this.shortcutContextMenuDisplayEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.shortcutContextMenuDisplayEvent = (ObroVik.MSO.OBDELIXOlContextMenu_EventHandler)System.Delegate.Remove(this.shortcutContextMenuDisplayEvent, value);
            }
        }

        /// <summary>
        /// Second argument is the view, supplied by DoViewContextMenuDisplay.
        /// </summary>
        [DescriptionAttribute("Occurs before a context menu is displayed for a view (Outlook 2007).")]
        [CategoryAttribute("Application")]
        public event ObroVik.MSO.OBDELIXOlContextMenu_EventHandler ViewContextMenuDisplay
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.viewContextMenuDisplayEvent = (ObroVik.MSO.OBDELIXOlContextMenu_EventHandler)System.Delegate.Combine(this.viewContextMenuDisplayEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.viewContextMenuDisplayEvent = (ObroVik.MSO.OBDELIXOlContextMenu_EventHandler)System.Delegate.Remove(this.viewContextMenuDisplayEvent, value);
            }
        }

        /// <summary>
        /// Second argument is the item selection. Handlers may change the command bar object they
        /// receive before the menu shows.
        /// </summary>
        [DescriptionAttribute("Occurs before a context menu is displayed for a collection of Outlook items (Outlook 2007).")]
        [CategoryAttribute("Application")]
        public event ObroVik.MSO.OBDELIXOlContextMenu_EventHandler ItemContextMenuDisplay
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.itemContextMenuDisplayEvent = (ObroVik.MSO.OBDELIXOlContextMenu_EventHandler)System.Delegate.Combine(this.itemContextMenuDisplayEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.itemContextMenuDisplayEvent = (ObroVik.MSO.OBDELIXOlContextMenu_EventHandler)System.Delegate.Remove(this.itemContextMenuDisplayEvent, value);
            }
        }

        /// <summary>
        /// Raised from DoContextMenuClose with the OBDELIXOlContextMenu value the caller supplies.
        /// </summary>
        [DescriptionAttribute("Occurs after a context menu is closed (Outlook 2007).")]
        [CategoryAttribute("Application")]
        public event ObroVik.MSO.OBDELIXOlContextMenuClose_EventHandler ContextMenuClose
        {
            // Only this event and its raiser use OBDELIXOlContextMenuClose_EventHandler, so
            // handlers for the display events cannot be attached here.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.contextMenuCloseEvent = (ObroVik.MSO.OBDELIXOlContextMenuClose_EventHandler)System.Delegate.Combine(this.contextMenuCloseEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.contextMenuCloseEvent = (ObroVik.MSO.OBDELIXOlContextMenuClose_EventHandler)System.Delegate.Remove(this.contextMenuCloseEvent, value);
            }
        }

        /// <summary>
        /// Handlers get the loaded item as a plain object from DoItemLoad. No args wrapper is
        /// built.
        /// </summary>
        [DescriptionAttribute("Occurs when an Outlook item is loaded into memory (Outlook 2007).")]
        [CategoryAttribute("Application")]
        public event ObroVik.MSO.OBDELIXOlItem_EventHandler ItemLoad
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.itemLoadEvent = (ObroVik.MSO.OBDELIXOlItem_EventHandler)System.Delegate.Combine(this.itemLoadEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.itemLoadEvent = (ObroVik.MSO.OBDELIXOlItem_EventHandler)System.Delegate.Remove(this.itemLoadEvent, value);
            }
        }

        /// <summary>
        /// Cancelable. The args hold the folder to share and the incoming flag, and
        /// DoBeforeFolderSharingDialog copies Cancel back.
        /// </summary>
        [DescriptionAttribute("Occurs before the Sharing dialog box is displayed for a selected Folder object (Outlook 2007).")]
        [CategoryAttribute("Application")]
        public event ObroVik.MSO.OBDELIXOlBeforeFolderSharingDialog_EventHandler BeforeFolderSharingDialog
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.beforeFolderSharingDialogEvent = (ObroVik.MSO.OBDELIXOlBeforeFolderSharingDialog_EventHandler)System.Delegate.Combine(this.beforeFolderSharingDialogEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.beforeFolderSharingDialogEvent = (ObroVik.MSO.OBDELIXOlBeforeFolderSharingDialog_EventHandler)System.Delegate.Remove(this.beforeFolderSharingDialogEvent, value);
            }
        }

        /// <summary>
        /// Handlers get an args object whose ActivePageName they may change. DoPageChange writes
        /// the final name back to its caller.
        /// </summary>
        [DescriptionAttribute("Occurs when the active form page changes, either programmatically or by user action, on an Inspector object (Outlook 2007).")]
        [CategoryAttribute("Inspector")]
        public event ObroVik.MSO.OBDELIXOlPageChange_EventHandler PageChange
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.pageChangeEvent = (ObroVik.MSO.OBDELIXOlPageChange_EventHandler)System.Delegate.Combine(this.pageChangeEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.pageChangeEvent = (ObroVik.MSO.OBDELIXOlPageChange_EventHandler)System.Delegate.Remove(this.pageChangeEvent, value);
            }
        }

        /// <summary>
        /// Raised with EventArgs.Empty by DoAutoDiscoverComplete. Handlers must fetch any result
        /// data on their own.
        /// </summary>
        [DescriptionAttribute("Occurs after Outlook has finished accessing the auto-discovery service of an Exchange server and has the related information available in NameSpace.AutoDiscoverXml (Outlook 2007).")]
        [CategoryAttribute("Namespace")]
        public event System.EventHandler AutoDiscoverComplete
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.autoDiscoverCompleteEvent = (System.EventHandler)System.Delegate.Combine(this.autoDiscoverCompleteEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.autoDiscoverCompleteEvent = (System.EventHandler)System.Delegate.Remove(this.autoDiscoverCompleteEvent, value);
            }
        }

        /// <summary>
        /// Handlers answer by setting Region on the args, and DoGetFormRegionStorage returns that
        /// object to its caller.
        /// </summary>
        [DescriptionAttribute("Obtains appropriate storage for a form region based on the specified information.")]
        [CategoryAttribute("Form Regions")]
        public event ObroVik.MSO.OBDELIXOlGetFormRegionStorage_EventHandler OnGetFormRegionStorage
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.getFormRegionStorageEvent = (ObroVik.MSO.OBDELIXOlGetFormRegionStorage_EventHandler)System.Delegate.Combine(this.getFormRegionStorageEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.getFormRegionStorageEvent = (ObroVik.MSO.OBDELIXOlGetFormRegionStorage_EventHandler)System.Delegate.Remove(this.getFormRegionStorageEvent, value);
            }
        }

        /// <summary>
        /// Handlers receive the form region object from DoBeforeFormRegionShow and change it in
        /// place. Nothing is returned.
        /// </summary>
        [DescriptionAttribute("Allows an add-in to update the user interface of a form region before it is displayed.")]
        [CategoryAttribute("Form Regions")]
        public event ObroVik.MSO.OBDELIXOlBeforeFormRegionShow_EventHandler OnBeforeFormRegionShow
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.beforeFormRegionShowEvent = (ObroVik.MSO.OBDELIXOlBeforeFormRegionShow_EventHandler)System.Delegate.Combine(this.beforeFormRegionShowEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.beforeFormRegionShowEvent = (ObroVik.MSO.OBDELIXOlBeforeFormRegionShow_EventHandler)System.Delegate.Remove(this.beforeFormRegionShowEvent, value);
            }
        }

        /// <summary>
        /// Handlers answer by setting Manifest on the args, and DoGetFormRegionManifest returns it.
        /// </summary>
        [DescriptionAttribute("Obtains the XML manifest for a form region.")]
        [CategoryAttribute("Form Regions")]
        public event ObroVik.MSO.OBDELIXOlGetFormRegionManifest_EventHandler OnGetFormRegionManifest
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.getFormRegionManifestEvent = (ObroVik.MSO.OBDELIXOlGetFormRegionManifest_EventHandler)System.Delegate.Combine(this.getFormRegionManifestEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.getFormRegionManifestEvent = (ObroVik.MSO.OBDELIXOlGetFormRegionManifest_EventHandler)System.Delegate.Remove(this.getFormRegionManifestEvent, value);
            }
        }

        /// <summary>
        /// Handlers answer by setting IconObj on the args for the requested icon kind, and
        /// DoGetFormRegionIcon returns it.
        /// </summary>
        [DescriptionAttribute("Obtains an icon image that will be displayed for a particular type of icon for the form region.")]
        [CategoryAttribute("Form Regions")]
        public event ObroVik.MSO.OBDELIXOlGetFormRegionIcon_EventHandler OnGetFormRegionIcon
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.getFormRegionIconEvent = (ObroVik.MSO.OBDELIXOlGetFormRegionIcon_EventHandler)System.Delegate.Combine(this.getFormRegionIconEvent, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.getFormRegionIconEvent = (ObroVik.MSO.OBDELIXOlGetFormRegionIcon_EventHandler)System.Delegate.Remove(this.getFormRegionIconEvent, value);
            }
        }

        /// <summary>
        /// Browsable(false) hides the property from the designer's property grid. The override
        /// gives this event source a fixed name through the base type's ClassName property.
        /// </summary>
        [Browsable(false)]
        public override string ClassName
        {
            get
            {
                return "Microsoft Outlook Events";
            }
        }

        /// <summary>
        /// Raises ItemSend with the caller's cancel flag by reference. Trace: cancel arrives false,
        /// handler A sets Cancel true, handler B leaves it, so the caller gets true. With no
        /// handlers, or if a handler throws, the flag keeps its incoming value.
        /// </summary>
        internal void DoItemSend(object item, ref bool cancel)
        {
            // Null means nobody has subscribed. Returning here also avoids building an args object
            // that nobody reads.
            if (null != this.itemSendEvent)
            {
                try
                {
                    // Seeding the args with the incoming flag lets handlers see whether the send
                    // is already cancelled.
                    ObroVik.MSO.OBDELIXOlItemSendEventArgs eventArgs = new ObroVik.MSO.OBDELIXOlItemSendEventArgs(item, cancel);
                    // All handlers share this one args object and run in subscription order, so a
                    // later handler can reverse an earlier handler's Cancel.
                    this.itemSendEvent(this, eventArgs);
                    // Runs only when every handler returned normally. An exception skips it, so a
                    // failing handler never changes the caller's flag.
                    cancel = eventArgs.Cancel;
                }
                catch (System.Exception e)
                {
                    // The exception is wrapped and reported rather than rethrown, so it does not
                    // travel back into the host's call. Handlers after the one that threw are
                    // skipped.
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// No data to pass, so the shared EventArgs.Empty instance is sent instead of allocating
        /// args.
        /// </summary>
        internal void DoNewMail()
        {
            if (null != this.newMailEvent)
            {
                try
                {
                    this.newMailEvent(this, EventArgs.Empty);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Passes the item straight through. With no args object there is nothing to copy back
        /// afterwards.
        /// </summary>
        internal void DoReminder(object item)
        {
            if (null != this.reminderEvent)
            {
                try
                {
                    this.reminderEvent(this, item);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Hands the pages object to each handler in turn. Since they all get the same reference,
        /// changes one handler makes are visible to the next.
        /// </summary>
        internal void DoOptionPagesAdd(object pages)
        {
            if (null != this.optionPagesAddEvent)
            {
                try
                {
                    this.optionPagesAddEvent(this, pages);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Same guard-invoke-report shape as DoNewMail. If a handler throws at startup, the
        /// exception goes to AddinModule.DoError and the caller carries on.
        /// </summary>
        internal void DoStartup()
        {
            if (null != this.startupEvent)
            {
                try
                {
                    this.startupEvent(this, EventArgs.Empty);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Raises Quit. An exception from a handler is reported rather than thrown, so it cannot
        /// interrupt the caller's shutdown path.
        /// </summary>
        internal void DoQuit()
        {
            if (null != this.quitEvent)
            {
                try
                {
                    this.quitEvent(this, EventArgs.Empty);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Forwards the inspector and its folder name unchanged. Either may be null if the caller
        /// passes null, since nothing here checks them.
        /// </summary>
        internal void DoNewInspector(object inspector, string folderName)
        {
            if (null != this.newInspectorEvent)
            {
                try
                {
                    this.newInspectorEvent(this, inspector, folderName);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Same forwarding as DoNewInspector, for the activation event.
        /// </summary>
        internal void DoInspectorActivate(object inspector, string folderName)
        {
            if (null != this.inspectorActivateEvent)
            {
                try
                {
                    this.inspectorActivateEvent(this, inspector, folderName);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Raises InspectorAddCommandBars with the inspector and folder name. The caller decides
        /// when in its own sequence this happens.
        /// </summary>
        internal void DoInspectorAddCommandBars(object inspector, string folderName)
        {
            if (null != this.inspectorAddCommandBarsEvent)
            {
                try
                {
                    this.inspectorAddCommandBarsEvent(this, inspector, folderName);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Forwards the inspector and folder name to InspectorDeactivate handlers.
        /// </summary>
        internal void DoInspectorDeactivate(object inspector, string folderName)
        {
            if (null != this.inspectorDeactivateEvent)
            {
                try
                {
                    this.inspectorDeactivateEvent(this, inspector, folderName);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Handlers receive the inspector and folder name.
        /// </summary>
        internal void DoInspectorClose(object inspector, string folderName, int itemClass)
        {
            if (null != this.inspectorCloseEvent)
            {
                try
                {
                    this.inspectorCloseEvent(this, inspector, folderName);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Explorer raisers take only the explorer object and pass it on as the sole event
        /// argument.
        /// </summary>
        internal void DoNewExplorer(object explorer)
        {
            if (null != this.newExplorerEvent)
            {
                try
                {
                    this.newExplorerEvent(this, explorer);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Forwards the explorer that became active.
        /// </summary>
        internal void DoExplorerActivate(object explorer)
        {
            if (null != this.explorerActivateEvent)
            {
                try
                {
                    this.explorerActivateEvent(this, explorer);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Raises ExplorerAddCommandBars. Handlers act on the explorer reference directly, since
        /// nothing is returned.
        /// </summary>
        internal void DoExplorerAddCommandBars(object explorer)
        {
            if (null != this.explorerAddCommandBarsEvent)
            {
                try
                {
                    this.explorerAddCommandBarsEvent(this, explorer);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Raised after the folder change, so there is no cancel flag to handle here.
        /// </summary>
        internal void DoExplorerFolderSwitch(object explorer)
        {
            if (null != this.explorerFolderSwitchEvent)
            {
                try
                {
                    this.explorerFolderSwitchEvent(this, explorer);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Forwards the closing explorer. An exception from a handler is reported and does not stop
        /// the caller from closing.
        /// </summary>
        internal void DoExplorerClose(object explorer)
        {
            if (null != this.explorerCloseEvent)
            {
                try
                {
                    this.explorerCloseEvent(this, explorer);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Like DoItemSend, but the args also carry the explorer and the target folder. Trace:
        /// cancel arrives true, a handler sets Cancel false, so the caller receives false and the
        /// switch can go on.
        /// </summary>
        internal void DoExplorerBeforeFolderSwitch(object explorer, object newFolder, ref bool cancel)
        {
            if (null != this.explorerBeforeFolderSwitchEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXOlExplorerBeforeFolderSwitchEventArgs eventArgs = new ObroVik.MSO.OBDELIXOlExplorerBeforeFolderSwitchEventArgs(explorer, newFolder, cancel);
                    this.explorerBeforeFolderSwitchEvent(this, eventArgs);
                    // Skipped when a handler throws, so the caller's flag keeps the value it came
                    // in with.
                    cancel = eventArgs.Cancel;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Post-change notification with the explorer only. There is no flag.
        /// </summary>
        internal void DoExplorerViewSwitch(object explorer)
        {
            if (null != this.explorerViewSwitchEvent)
            {
                try
                {
                    this.explorerViewSwitchEvent(this, explorer);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Seeds the args with the explorer, the new view and the caller's flag, then copies Cancel
        /// back after every handler has returned.
        /// </summary>
        internal void DoExplorerBeforeViewSwitch(object explorer, object newView, ref bool cancel)
        {
            if (null != this.explorerBeforeViewSwitchEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXOlExplorerBeforeViewSwitchEventArgs eventArgs = new ObroVik.MSO.OBDELIXOlExplorerBeforeViewSwitchEventArgs(explorer, newView, cancel);
                    this.explorerBeforeViewSwitchEvent(this, eventArgs);
                    // Written back only on normal completion. After an exception the incoming
                    // value stands.
                    cancel = eventArgs.Cancel;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Forwards the explorer to ExplorerDeactivate handlers.
        /// </summary>
        internal void DoExplorerDeactivate(object explorer)
        {
            if (null != this.explorerDeactivateEvent)
            {
                try
                {
                    this.explorerDeactivateEvent(this, explorer);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Forwards the explorer. Handlers read the new selection from it.
        /// </summary>
        internal void DoExplorerSelectionChange(object explorer)
        {
            if (null != this.explorerSelectionChangeEvent)
            {
                try
                {
                    this.explorerSelectionChangeEvent(this, explorer);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Passes the pages object and its folder as separate arguments, in that order.
        /// </summary>
        internal void DoNamespaceOptionPagesAdd(object pages, object folder)
        {
            if (null != this.namespaceOptionPagesAddEvent)
            {
                try
                {
                    this.namespaceOptionPagesAddEvent(this, pages, folder);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Raises CommandBarsUpdate with EventArgs.Empty.
        /// </summary>
        internal void DoCommandBarsUpdate()
        {
            if (null != this.commandBarsUpdateEvent)
            {
                try
                {
                    this.commandBarsUpdateEvent(this, EventArgs.Empty);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Forwards the search object unchanged to AdvancedSearchComplete handlers.
        /// </summary>
        internal void DoAdvancedSearchComplete(object searchObj)
        {
            if (null != this.advancedSearchCompleteEvent)
            {
                try
                {
                    this.advancedSearchCompleteEvent(this, searchObj);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Same as DoAdvancedSearchComplete but for a stopped search.
        /// </summary>
        internal void DoAdvancedSearchStopped(object searchObj)
        {
            if (null != this.advancedSearchStoppedEvent)
            {
                try
                {
                    this.advancedSearchStoppedEvent(this, searchObj);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Raises MAPILogonComplete with EventArgs.Empty. There is nothing to return.
        /// </summary>
        internal void DoMAPILogonComplete()
        {
            if (null != this.mapiLogonCompleteEvent)
            {
                try
                {
                    this.mapiLogonCompleteEvent(this, EventArgs.Empty);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// The window and clipboard raisers below all wrap just the incoming flag in
        /// OBDELIXHostActionEventArgs and copy Cancel back when every handler succeeds.
        /// </summary>
        internal void DoExplorerBeforeMaximize(ref bool cancel)
        {
            if (null != this.explorerBeforeMaximizeEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXHostActionEventArgs eventArgs = new ObroVik.MSO.OBDELIXHostActionEventArgs(cancel);
                    this.explorerBeforeMaximizeEvent(this, eventArgs);
                    // Example: with two handlers, where the first sets Cancel true and the second
                    // sets it false, the caller receives false, because the last write wins.
                    cancel = eventArgs.Cancel;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Same flag round trip as DoExplorerBeforeMaximize, for minimizing.
        /// </summary>
        internal void DoExplorerBeforeMinimize(ref bool cancel)
        {
            if (null != this.explorerBeforeMinimizeEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXHostActionEventArgs eventArgs = new ObroVik.MSO.OBDELIXHostActionEventArgs(cancel);
                    this.explorerBeforeMinimizeEvent(this, eventArgs);
                    cancel = eventArgs.Cancel;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Flag round trip for ExplorerBeforeMove. The caller's flag is untouched when nobody
        /// subscribes.
        /// </summary>
        internal void DoExplorerBeforeMove(ref bool cancel)
        {
            if (null != this.explorerBeforeMoveEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXHostActionEventArgs eventArgs = new ObroVik.MSO.OBDELIXHostActionEventArgs(cancel);
                    this.explorerBeforeMoveEvent(this, eventArgs);
                    cancel = eventArgs.Cancel;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Flag round trip for ExplorerBeforeSize.
        /// </summary>
        internal void DoExplorerBeforeSize(ref bool cancel)
        {
            if (null != this.explorerBeforeSizeEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXHostActionEventArgs eventArgs = new ObroVik.MSO.OBDELIXHostActionEventArgs(cancel);
                    this.explorerBeforeSizeEvent(this, eventArgs);
                    cancel = eventArgs.Cancel;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Flag round trip for ExplorerBeforeItemCopy. The args say nothing about which items are
        /// being copied.
        /// </summary>
        internal void DoExplorerBeforeItemCopy(ref bool cancel)
        {
            if (null != this.explorerBeforeItemCopyEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXHostActionEventArgs eventArgs = new ObroVik.MSO.OBDELIXHostActionEventArgs(cancel);
                    this.explorerBeforeItemCopyEvent(this, eventArgs);
                    cancel = eventArgs.Cancel;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Flag round trip for ExplorerBeforeItemCut.
        /// </summary>
        internal void DoExplorerBeforeItemCut(ref bool cancel)
        {
            if (null != this.explorerBeforeItemCutEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXHostActionEventArgs eventArgs = new ObroVik.MSO.OBDELIXHostActionEventArgs(cancel);
                    this.explorerBeforeItemCutEvent(this, eventArgs);
                    cancel = eventArgs.Cancel;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Unlike the copy and cut raisers, this builds args with the clipboard content and the
        /// target folder as well as the incoming flag.
        /// </summary>
        internal void DoExplorerBeforeItemPaste(object clipboardContent, object folder, ref bool cancel)
        {
            if (null != this.explorerBeforeItemPasteEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXOlExplorerBeforeItemPasteEventArgs eventArgs = new ObroVik.MSO.OBDELIXOlExplorerBeforeItemPasteEventArgs(clipboardContent, folder, cancel);
                    this.explorerBeforeItemPasteEvent(this, eventArgs);
                    // Reached only when no handler threw. After a failure the paste decision stays
                    // as the caller passed it.
                    cancel = eventArgs.Cancel;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Inspector counterpart of DoExplorerBeforeMaximize, with the same flag round trip.
        /// </summary>
        internal void DoInspectorBeforeMaximize(ref bool cancel)
        {
            if (null != this.inspectorBeforeMaximizeEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXHostActionEventArgs eventArgs = new ObroVik.MSO.OBDELIXHostActionEventArgs(cancel);
                    this.inspectorBeforeMaximizeEvent(this, eventArgs);
                    cancel = eventArgs.Cancel;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Flag round trip for InspectorBeforeMinimize.
        /// </summary>
        internal void DoInspectorBeforeMinimize(ref bool cancel)
        {
            if (null != this.inspectorBeforeMinimizeEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXHostActionEventArgs eventArgs = new ObroVik.MSO.OBDELIXHostActionEventArgs(cancel);
                    this.inspectorBeforeMinimizeEvent(this, eventArgs);
                    cancel = eventArgs.Cancel;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Flag round trip for InspectorBeforeMove.
        /// </summary>
        internal void DoInspectorBeforeMove(ref bool cancel)
        {
            if (null != this.inspectorBeforeMoveEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXHostActionEventArgs eventArgs = new ObroVik.MSO.OBDELIXHostActionEventArgs(cancel);
                    this.inspectorBeforeMoveEvent(this, eventArgs);
                    cancel = eventArgs.Cancel;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Flag round trip for InspectorBeforeSize. It is skipped entirely when no handler is
        /// attached.
        /// </summary>
        internal void DoInspectorBeforeSize(ref bool cancel)
        {
            if (null != this.inspectorBeforeSizeEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXHostActionEventArgs eventArgs = new ObroVik.MSO.OBDELIXHostActionEventArgs(cancel);
                    this.inspectorBeforeSizeEvent(this, eventArgs);
                    cancel = eventArgs.Cancel;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Forwards the identifier string unchanged. An empty or null string reaches handlers as
        /// given.
        /// </summary>
        internal void DoNewMailEx(string entryIDCollection)
        {
            if (null != this.newMailExEvent)
            {
                try
                {
                    this.newMailExEvent(this, entryIDCollection);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Unlike the other cancelable raisers, the args are built without the incoming flag. Once
        /// handlers finish, cancel is replaced by whatever Cancel holds, which is the args type's
        /// own default if no handler set it. With no handlers, or after an exception, cancel stays
        /// as it came in.
        /// </summary>
        internal void DoBeforeReminderShow(ref bool cancel)
        {
            if (null != this.beforeReminderShowEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXCancelEventArgs eventArgs = new ObroVik.MSO.OBDELIXCancelEventArgs();
                    this.beforeReminderShowEvent(this, eventArgs);
                    // Overwrites the caller's flag even when no handler touched Cancel, because
                    // the incoming value was never placed in the args.
                    cancel = eventArgs.Cancel;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Forwards the added reminder object.
        /// </summary>
        internal void DoReminderAdd(object reminderObj)
        {
            if (null != this.reminderAddEvent)
            {
                try
                {
                    this.reminderAddEvent(this, reminderObj);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Forwards the changed reminder object.
        /// </summary>
        internal void DoReminderChange(object reminderObj)
        {
            if (null != this.reminderChangeEvent)
            {
                try
                {
                    this.reminderChangeEvent(this, reminderObj);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Forwards the reminder that is firing. There is no flag to copy back.
        /// </summary>
        internal void DoReminderFire(object reminderObj)
        {
            if (null != this.reminderFireEvent)
            {
                try
                {
                    this.reminderFireEvent(this, reminderObj);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Raises ReminderRemove with EventArgs.Empty. The removed reminder is not passed.
        /// </summary>
        internal void DoReminderRemove()
        {
            if (null != this.reminderRemoveEvent)
            {
                try
                {
                    this.reminderRemoveEvent(this, EventArgs.Empty);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Forwards the snoozed reminder object.
        /// </summary>
        internal void DoSnooze(object reminderObj)
        {
            if (null != this.snoozeEvent)
            {
                try
                {
                    this.snoozeEvent(this, reminderObj);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// The folder is passed beside the args rather than inside them. The page and the incoming
        /// flag go in the args, and Cancel is copied back as in DoItemSend.
        /// </summary>
        internal void DoNamespaceBeforeOptionPageAdd(ObroVik.MSO.OBDELIXOlFolderPage fp, object folder, ref bool cancel)
        {
            if (null != this.namespaceBeforeOptionPageAddEvent)
            {
                try
                {
                    // The same OBDELIXOptionPageAddEventArgs type serves the application-level and
                    // folder-level option page events, so handlers can share code for the page and
                    // Cancel.
                    ObroVik.MSO.OBDELIXOptionPageAddEventArgs eventArgs = new ObroVik.MSO.OBDELIXOptionPageAddEventArgs(fp, cancel);
                    this.namespaceBeforeOptionPageAddEvent(this, folder, eventArgs);
                    // Only the last Cancel written by any handler reaches the caller, and only if
                    // none of them threw.
                    cancel = eventArgs.Cancel;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Application-level twin of DoNamespaceBeforeOptionPageAdd, with no folder. Handlers see
        /// the page and the caller's flag, and can veto by setting Cancel true.
        /// </summary>
        internal void DoBeforeOptionPageAdd(ObroVik.MSO.OBDELIXOlFolderPage page, ref bool cancel)
        {
            if (null != this.beforeOptionPageAddEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXOptionPageAddEventArgs eventArgs = new ObroVik.MSO.OBDELIXOptionPageAddEventArgs(page, cancel);
                    this.beforeOptionPageAddEvent(this, eventArgs);
                    cancel = eventArgs.Cancel;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Context-menu raisers pass the command bar first and the clicked target second, here the
        /// attachment selection.
        /// </summary>
        internal void DoAttachmentContextMenuDisplay(object commandBar, object attachmentSelection)
        {
            if (null != this.attachmentContextMenuDisplayEvent)
            {
                try
                {
                    this.attachmentContextMenuDisplayEvent(this, commandBar, attachmentSelection);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Passes the command bar and the folder the menu was opened on.
        /// </summary>
        internal void DoFolderContextMenuDisplay(object commandBar, object folder)
        {
            if (null != this.folderContextMenuDisplayEvent)
            {
                try
                {
                    this.folderContextMenuDisplayEvent(this, commandBar, folder);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Passes the command bar and the store.
        /// </summary>
        internal void DoStoreContextMenuDisplay(object commandBar, object store)
        {
            if (null != this.storeContextMenuDisplayEvent)
            {
                try
                {
                    this.storeContextMenuDisplayEvent(this, commandBar, store);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Passes the command bar and the shortcut.
        /// </summary>
        internal void DoShortcutContextMenuDisplay(object commandBar, object shortcut)
        {
            if (null != this.shortcutContextMenuDisplayEvent)
            {
                try
                {
                    this.shortcutContextMenuDisplayEvent(this, commandBar, shortcut);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Passes the command bar and the view.
        /// </summary>
        internal void DoViewContextMenuDisplay(object commandBar, object view)
        {
            if (null != this.viewContextMenuDisplayEvent)
            {
                try
                {
                    this.viewContextMenuDisplayEvent(this, commandBar, view);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Passes the command bar and the item selection.
        /// </summary>
        internal void DoItemContextMenuDisplay(object commandBar, object selection)
        {
            if (null != this.itemContextMenuDisplayEvent)
            {
                try
                {
                    this.itemContextMenuDisplayEvent(this, commandBar, selection);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// The OBDELIXOlContextMenu value is passed as given, so handlers can tell which menu closed.
        /// </summary>
        internal void DoContextMenuClose(ObroVik.MSO.OBDELIXOlContextMenu contextMenu)
        {
            // Raised with the enum value alone. No command bar or selection comes with it.
            if (null != this.contextMenuCloseEvent)
            {
                try
                {
                    this.contextMenuCloseEvent(this, contextMenu);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Forwards the loaded item directly, with no args wrapper.
        /// </summary>
        internal void DoItemLoad(object item)
        {
            if (null != this.itemLoadEvent)
            {
                try
                {
                    this.itemLoadEvent(this, item);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Seeds args with the folder and the caller's flag. Cancel is copied back only when every
        /// handler finishes normally.
        /// </summary>
        internal void DoBeforeFolderSharingDialog(object folderToShare, ref bool cancel)
        {
            if (null != this.beforeFolderSharingDialogEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXOlBeforeFolderSharingDialogEventArgs eventArgs = new ObroVik.MSO.OBDELIXOlBeforeFolderSharingDialogEventArgs(folderToShare, cancel);
                    this.beforeFolderSharingDialogEvent(this, eventArgs);
                    cancel = eventArgs.Cancel;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Handlers may replace ActivePageName. Example: the caller passes "General", one handler
        /// sets "Details", and the caller's string becomes "Details". With no handlers, or when one
        /// throws, the original string stays.
        /// </summary>
        internal void DoPageChange(ref string activePageName)
        {
            if (null != this.pageChangeEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXOlPageChangeEventArgs eventArgs = new ObroVik.MSO.OBDELIXOlPageChangeEventArgs(activePageName);
                    this.pageChangeEvent(this, eventArgs);
                    // Copied after every handler has run, so the last handler to assign the name
                    // decides the result.
                    activePageName = eventArgs.ActivePageName;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Raises AutoDiscoverComplete with EventArgs.Empty.
        /// </summary>
        internal void DoAutoDiscoverComplete()
        {
            if (null != this.autoDiscoverCompleteEvent)
            {
                try
                {
                    this.autoDiscoverCompleteEvent(this, EventArgs.Empty);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Returns whatever the handlers left in Region, which may still be null if none assigned
        /// it. Returns null without raising when nobody subscribes, and also after a handler
        /// throws, because the catch falls through to the final return.
        /// </summary>
        internal object DoGetFormRegionStorage(string formRegionName, object item, int lcid, ObroVik.MSO.OBDELIXOlFormRegionMode formRegionMode, ObroVik.MSO.OBDELIXOlFormRegionSize formRegionSize)
        {
            if (null != this.getFormRegionStorageEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXOlGetFormRegionStorageEventArgs eventArgs = new ObroVik.MSO.OBDELIXOlGetFormRegionStorageEventArgs(formRegionName, item, lcid, formRegionMode, formRegionSize);
                    this.getFormRegionStorageEvent(this, eventArgs);
                    // Every handler writes to the same args object, so with several subscribers
                    // the last one to set Region wins.
                    return eventArgs.Region;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
            // Reached when there are no handlers or a handler threw. Callers get null in both
            // cases and cannot tell which.
            return null;
        }

        /// <summary>
        /// Forwards the form region object unchanged. Handlers modify it in place.
        /// </summary>
        internal void DoBeforeFormRegionShow(object formRegion)
        {
            if (null != this.beforeFormRegionShowEvent)
            {
                try
                {
                    this.beforeFormRegionShowEvent(this, formRegion);
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
        }

        /// <summary>
        /// Returns the Manifest value that the handlers set. It returns null when nobody
        /// subscribes, when no handler assigns it, or when a handler throws.
        /// </summary>
        internal object DoGetFormRegionManifest(string formRegionName, int lcid)
        {
            if (null != this.getFormRegionManifestEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXOlGetFormRegionManifestEventArgs eventArgs = new ObroVik.MSO.OBDELIXOlGetFormRegionManifestEventArgs(formRegionName, lcid);
                    this.getFormRegionManifestEvent(this, eventArgs);
                    // The last handler to assign Manifest decides what the caller receives.
                    return eventArgs.Manifest;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
            // Shared fallback for the no-handler and exception paths.
            return null;
        }

        /// <summary>
        /// Builds args from the region name, the locale identifier and the requested icon kind,
        /// then returns IconObj, or null in the same cases as DoGetFormRegionManifest.
        /// </summary>
        internal object DoGetFormRegionIcon(string formRegionName, int lcid, ObroVik.MSO.OBDELIXOlFormRegionIcon icon)
        {
            if (null != this.getFormRegionIconEvent)
            {
                try
                {
                    ObroVik.MSO.OBDELIXOlGetFormRegionIconEventArgs eventArgs = new ObroVik.MSO.OBDELIXOlGetFormRegionIconEventArgs(formRegionName, lcid, icon);
                    this.getFormRegionIconEvent(this, eventArgs);
                    // Whatever the last writer left in IconObj goes back to the caller, null
                    // included.
                    return eventArgs.IconObj;
                }
                catch (System.Exception e)
                {
                    AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
                }
            }
            // Fallback when there are no subscribers or a handler threw.
            return null;
        }
    }
}
