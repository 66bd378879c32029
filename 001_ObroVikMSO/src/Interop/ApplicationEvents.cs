// The Office applications' event interfaces that the framework's sink helpers implement
// (Word, Excel, PowerPoint, Project, Publisher, Visio, MapPoint), declared by the framework itself as
// in _MSOUtilsHelpers.cs. Each IID is the one the sink advises on; the members are those the sinks
// implement. A host (or its stand-in) raises an event by calling the member on each advised sink.
using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// The oldest Word interface here. Its thirteen members reappear first, in the same order, in
    /// IWordApplicationEvents3 and IWordApplicationEvents4, so one public method per event in a
    /// sink class can implement all three interfaces at once.
    /// </summary>
    [ComImport]
    [GuidAttribute("000209FE-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IWordApplicationEvents2
    {
        /// <summary>
        /// Passed by reference, so a value a sink assigns to cancel goes back to the caller that
        /// raised the event; setting it to true asks Word to stop the action.
        /// </summary>
        void DocumentBeforeClose(object doc, ref bool cancel);
        void DocumentBeforePrint(object doc, ref bool cancel);
        /// <summary>
        /// Both saveAsUI and cancel are by reference here, so a sink can change whether the Save As
        /// dialog appears as well as cancel. In the Excel, Project and MapPoint save events
        /// saveAsUI is by value and a change to it goes nowhere.
        /// </summary>
        void DocumentBeforeSave(object doc, ref bool saveAsUI, ref bool cancel);
        void DocumentChange();
        void DocumentOpen(object doc);
        void NewDocument(object doc);
        void Quit();
        void Startup();
        void WindowActivate(object doc, object wn);
        void WindowBeforeDoubleClick(object sel, ref bool cancel);
        void WindowBeforeRightClick(object sel, ref bool cancel);
        void WindowDeactivate(object doc, object wn);
        void WindowSelectionChange(object sel);
    }

    /// <summary>
    /// Adds eleven members, from EPostagePropertyDialog on, after the thirteen it repeats from
    /// IWordApplicationEvents2.
    /// </summary>
    [ComImport]
    [GuidAttribute("00020A00-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IWordApplicationEvents3
    {
        void DocumentBeforeClose(object doc, ref bool cancel);
        void DocumentBeforePrint(object doc, ref bool cancel);
        void DocumentBeforeSave(object doc, ref bool saveAsUI, ref bool cancel);
        void DocumentChange();
        void DocumentOpen(object doc);
        void NewDocument(object doc);
        void Quit();
        void Startup();
        void WindowActivate(object doc, object wn);
        void WindowBeforeDoubleClick(object sel, ref bool cancel);
        void WindowBeforeRightClick(object sel, ref bool cancel);
        void WindowDeactivate(object doc, object wn);
        void WindowSelectionChange(object sel);
        void EPostagePropertyDialog(object document);
        void EPostageInsert(object document);
        void MailMergeAfterMerge(object document, object documentResult);
        void MailMergeAfterRecordMerge(object document);
        void MailMergeBeforeMerge(object document, long startRecord, long endRecord, ref bool cancel);
        void MailMergeBeforeRecordMerge(object document, ref bool cancel);
        void MailMergeDataSourceLoad(object document);
        void MailMergeDataSourceValidate(object document, ref bool handled);
        void MailMergeWizardSendToCustom(object document);
        /// <summary>
        /// All three trailing arguments are by reference, so a sink can rewrite the from and to
        /// states and mark the event handled. Publisher's member of the same name takes fromState
        /// alone, by value.
        /// </summary>
        void MailMergeWizardStateChange(object document, ref int fromState, ref int toState, ref bool handled);
        void WindowSize(object document, object window);
    }

    /// <summary>
    /// Adds five members after the twenty-four it repeats from IWordApplicationEvents3:
    /// XMLSelectionChange, XMLValidationError, DocumentSync, EPostageInsertEx and
    /// MailMergeDataSourceValidate2.
    /// </summary>
    [ComImport]
    [GuidAttribute("00020A01-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IWordApplicationEvents4
    {
        void DocumentBeforeClose(object doc, ref bool cancel);
        void DocumentBeforePrint(object doc, ref bool cancel);
        void DocumentBeforeSave(object doc, ref bool saveAsUI, ref bool cancel);
        void DocumentChange();
        void DocumentOpen(object doc);
        void NewDocument(object doc);
        void Quit();
        void Startup();
        void WindowActivate(object doc, object wn);
        void WindowBeforeDoubleClick(object sel, ref bool cancel);
        void WindowBeforeRightClick(object sel, ref bool cancel);
        void WindowDeactivate(object doc, object wn);
        void WindowSelectionChange(object sel);
        void EPostagePropertyDialog(object document);
        void EPostageInsert(object document);
        void MailMergeAfterMerge(object document, object documentResult);
        void MailMergeAfterRecordMerge(object document);
        void MailMergeBeforeMerge(object document, long startRecord, long endRecord, ref bool cancel);
        void MailMergeBeforeRecordMerge(object document, ref bool cancel);
        void MailMergeDataSourceLoad(object document);
        void MailMergeDataSourceValidate(object document, ref bool handled);
        void MailMergeWizardSendToCustom(object document);
        void MailMergeWizardStateChange(object document, ref int fromState, ref int toState, ref bool handled);
        void WindowSize(object document, object window);
        void XMLSelectionChange(object selection, object oldXMLNode, object newXMLNode, ref long reason);
        void XMLValidationError(object xmlNode);
        /// <summary>
        /// The sync type arrives as OBDELIXSyncEventType, the same enum Excel's WorkbookSync uses,
        /// while PowerPoint's PresentationSync leaves it a plain object.
        /// </summary>
        void DocumentSync(object document, OBDELIXSyncEventType syncEventType);
        /// <summary>
        /// The address positions, sizes, printer, paper feed and print flag all arrive by value, so
        /// only fCancel, the last argument, is written back.
        /// </summary>
        void EPostageInsertEx(object document, int cpDeliveryAddrStart, int cpDeliveryAddrEnd, int cpReturnAddrStart, int cpReturnAddrEnd, int xaWidth, int yaHeight, string bstrPrinterName, string bstrPaperFeed, bool fPrint, ref bool fCancel);
        void MailMergeDataSourceValidate2(object doc, ref bool handled);
    }

    /// <summary>
    /// The one Excel interface here. Sheets, ranges, workbooks, windows and pivot targets all
    /// arrive as plain objects, so a sink casts or late-binds them to reach their members.
    /// </summary>
    [ComImport]
    [GuidAttribute("00024413-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IExcelApplicationEvents
    {
        void NewWorkbook(object workbook);
        void SheetSelectionChange(object sheet, object range);
        void SheetBeforeDoubleClick(object sheet, object range, ref bool cancel);
        void SheetBeforeRightClick(object sheet, object range, ref bool cancel);
        void SheetActivate(object sheet);
        void SheetDeactivate(object sheet);
        void SheetCalculate(object sheet);
        void SheetChange(object sheet, object range);
        void WorkbookOpen(object workbook);
        void WorkbookActivate(object workbook);
        void WorkbookDeactivate(object workbook);
        void WorkbookBeforeClose(object workbook, ref bool cancel);
        /// <summary>
        /// saveAsUI is by value, unlike Word's DocumentBeforeSave, so only cancel travels back to
        /// Excel.
        /// </summary>
        void WorkbookBeforeSave(object workbook, bool saveAsUI, ref bool cancel);
        void WorkbookBeforePrint(object workbook, ref bool cancel);
        void WorkbookNewSheet(object workbook, object sheet);
        void WorkbookAddinInstall(object workbook);
        void WorkbookAddinUninstall(object workbook);
        void WindowResize(object workbook, object window);
        void WindowActivate(object workbook, object window);
        void WindowDeactivate(object workbook, object window);
        void SheetFollowHyperlink(object sheet, object hyperlink);
        void SheetPivotTableUpdate(object sheet, object target);
        void WorkbookPivotTableCloseConnection(object workbook, object target);
        void WorkbookPivotTableOpenConnection(object workbook, object target);
        void WorkbookSync(object workbook, OBDELIXSyncEventType syncEventType);
        /// <summary>
        /// Import and export each have a Before member whose ref bool cancel can stop the
        /// operation, and an After member. The After member reports its result through an enum with
        /// no named values, so a sink can only test that result's number.
        /// </summary>
        void WorkbookBeforeXmlImport(object workbook, object map, string url, bool isRefresh, ref bool cancel);
        void WorkbookAfterXmlImport(object workbook, object map, bool isRefresh, ADXxlXmlImportResult result);
        void WorkbookBeforeXmlExport(object workbook, object map, string url, ref bool cancel);
        void WorkbookAfterXmlExport(object workbook, object map, string url, ADXxlXmlExportResult result);
        void WorkbookRowsetComplete(object workbook, string description, string sheet, bool success);
        /// <summary>
        /// AfterCalculate is the only Excel member without arguments.
        /// </summary>
        void AfterCalculate();
    }

    /// <summary>
    /// Unlike every other interface in the file, each PowerPoint member returns int instead of
    /// void, so an implementing sink must return a value from every event. The parameters keep the
    /// host's short names (Pres, Wn, Sld).
    /// </summary>
    [ComImport]
    [GuidAttribute("914934C2-5A91-11CF-8700-00AA0060263B")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IPowerPointApplicationEvents
    {
        int WindowSelectionChange(object pSel);
        int WindowBeforeRightClick(object pSel, ref bool cancel);
        int WindowBeforeDoubleClick(object pSel, ref bool cancel);
        /// <summary>
        /// PresentationClose has no cancel argument, so a sink cannot stop a close from here.
        /// </summary>
        int PresentationClose(object Pres);
        int PresentationSave(object Pres);
        int PresentationOpen(object Pres);
        int NewPresentation(object Pres);
        int PresentationNewSlide(object Sld);
        int WindowActivate(object Pres, object Wn);
        int WindowDeactivate(object Pres, object Wn);
        int SlideShowBegin(object Wn);
        int SlideShowNextBuild(object Wn);
        int SlideShowNextSlide(object Wn);
        int SlideShowEnd(object Pres);
        int PresentationPrint(object Pres);
        int SlideSelectionChanged(object SldRange);
        int ColorSchemeChanged(object SldRange);
        /// <summary>
        /// With the two WindowBefore members this is one of three PowerPoint events that take a ref
        /// bool cancel.
        /// </summary>
        int PresentationBeforeSave(object Pres, ref bool cancel);
        int SlideShowNextClick(object Wn, object nEffect);
        int AfterNewPresentation(object Pres);
        int AfterPresentationOpen(object Pres);
        int PresentationSync(object Pres, object SyncEventType);
        int SlideShowOnNext(object Wn);
        int SlideShowOnPrevious(object Wn);
    }

    /// <summary>
    /// These fourteen members are repeated, in the same order, in the middle of
    /// IProjectApplicationEvents2, after that interface's own nineteen.
    /// </summary>
    [ComImport]
    [GuidAttribute("7B7597D0-0C9F-11D0-8C43-00A0C904DCD4")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IProjectApplicationEvents
    {
        void NewProject(object project);
        void ProjectBeforeTaskDelete(object task, ref bool cancel);
        void ProjectBeforeResourceDelete(object resource, ref bool cancel);
        void ProjectBeforeAssignmentDelete(object assignment, ref bool cancel);
        /// <summary>
        /// The changed field comes as OBDELIXField here and for resources, and as
        /// OBDELIXAssignmentField for assignments. newVal is a plain object, and cancel lets the
        /// sink refuse the change.
        /// </summary>
        void ProjectBeforeTaskChange(object task, OBDELIXField pjField, object newVal, ref bool cancel);
        void ProjectBeforeResourceChange(object resource, OBDELIXField pjField, object newVal, ref bool cancel);
        void ProjectBeforeAssignmentChange(object assignment, OBDELIXAssignmentField pjAssignmentField, object newVal, ref bool cancel);
        void ProjectBeforeTaskNew(object project, ref bool cancel);
        void ProjectBeforeResourceNew(object project, ref bool cancel);
        void ProjectBeforeAssignmentNew(object project, ref bool cancel);
        void ProjectBeforeClose(object project, ref bool cancel);
        void ProjectBeforePrint(object project, ref bool cancel);
        void ProjectBeforeSave(object project, bool saveAsUi, ref bool cancel);
        void ProjectCalculate(object project);
    }

    /// <summary>
    /// Opens with nineteen members of its own, then repeats all fourteen of
    /// IProjectApplicationEvents in the same order, then adds nine window and side pane members. A
    /// sink implementing both Project interfaces can therefore cover the shared events with one
    /// method each.
    /// </summary>
    [ComImport]
    [GuidAttribute("5066D7C4-1ED7-48C4-ACE7-299E109D368C")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IProjectApplicationEvents2
    {
        /// <summary>
        /// targetPage is by reference, so a sink can write a different page back to the caller.
        /// </summary>
        void LoadWebPage(object Window, ref string targetPage);
        void ProjectAfterSave();
        void ProjectTaskNew(object Project, int ID);
        void ProjectResourceNew(object Project, int ID);
        void ProjectAssignmentNew(object Project, int ID);
        /// <summary>
        /// The baseline members receive the baseline and interim choices as OBDELIX enums and the
        /// scope flags as bool, all by value, plus an Info object.
        /// </summary>
        void ProjectBeforeSaveBaseline(object Project, bool Interim, OBDELIXBaselines bl, OBDELIXSaveBaselineFrom interimCopy, OBDELIXSaveBaselineTo interimInto, bool AllTasks, bool RollupToSummaryTasks, bool RollupFromSubtasks, object Info);
        void ProjectBeforeClearBaseline(object Project, bool Interim, OBDELIXBaselines bl, OBDELIXSaveBaselineTo interimFrom, bool AllTasks, object Info);
        /// <summary>
        /// Members ending in 2 take an Info object where their older counterparts take ref bool
        /// cancel. None of their parameters is by reference, so any answer a sink gives must go
        /// through that object.
        /// </summary>
        void ProjectBeforeClose2(object Project, object Info);
        void ProjectBeforePrint2(object Project, object Info);
        void ProjectBeforeSave2(object Project, bool saveAsUI, object Info);
        void ProjectBeforeTaskDelete2(object Task, object Info);
        void ProjectBeforeResourceDelete2(object Resource, object Info);
        void ProjectBeforeAssignmentDelete2(object Assigment, object Info);
        void ProjectBeforeTaskChange2(object Task, OBDELIXField Field, object NewVal, object Info);
        void ProjectBeforeResourceChange2(object Resource, OBDELIXField Field, object NewVal, object Info);
        void ProjectBeforeAssignmentChange2(object Assigment, OBDELIXAssignmentField Field, object NewVal, object Info);
        void ProjectBeforeTaskNew2(object Project, object Info);
        void ProjectBeforeResourceNew2(object Project, object Info);
        void ProjectBeforeAssignmentNew2(object Project, object Info);
        /// <summary>
        /// ApplicationBeforeClose receives only Info and ProjectAfterSave receives nothing, so
        /// neither says which project it concerns.
        /// </summary>
        void ApplicationBeforeClose(object Info);
        void NewProject(object project);
        void ProjectBeforeTaskDelete(object task, ref bool cancel);
        void ProjectBeforeResourceDelete(object resource, ref bool cancel);
        void ProjectBeforeAssignmentDelete(object assignment, ref bool cancel);
        void ProjectBeforeTaskChange(object task, OBDELIXField pjField, object newVal, ref bool cancel);
        void ProjectBeforeResourceChange(object resource, OBDELIXField pjField, object newVal, ref bool cancel);
        void ProjectBeforeAssignmentChange(object assignment, OBDELIXAssignmentField pjAssignmentField, object newVal, ref bool cancel);
        void ProjectBeforeTaskNew(object project, ref bool cancel);
        void ProjectBeforeResourceNew(object project, ref bool cancel);
        void ProjectBeforeAssignmentNew(object project, ref bool cancel);
        void ProjectBeforeClose(object project, ref bool cancel);
        void ProjectBeforePrint(object project, ref bool cancel);
        void ProjectBeforeSave(object project, bool saveAsUi, ref bool cancel);
        void ProjectCalculate(object project);
        void WindowGoalAreaChange(object window, int goalArea);
        void WindowSelectionChange(object window, object selection, object selType);
        /// <summary>
        /// WindowBeforeViewChange passes all its arguments by value, and WindowViewChange reports
        /// the outcome through success.
        /// </summary>
        void WindowBeforeViewChange(object window, object prevView, object newView, bool projectHasViewWindow, object info);
        void WindowViewChange(object window, object prevView, object newView, bool success);
        void WindowActivate(object activatedWindow);
        void WindowDeactivate(object deactivatedWindow);
        void WindowSidepaneDisplayChange(object window, bool close);
        void WindowSidepaneTaskChange(object window, int id, bool isGoalArea);
        void WorkpaneDisplayChange(bool displayState);
    }

    /// <summary>
    /// Many names match Word's, but several signatures differ. MailMergeAfterMerge takes only the
    /// document, and MailMergeWizardStateChange takes fromState by value without toState or
    /// handled, so one method cannot implement the Word and Publisher member of the same name.
    /// </summary>
    [ComImport]
    [GuidAttribute("00021240-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IPublisherApplicationEvents
    {
        void WindowActivate(object window);
        void WindowDeactivate(object window);
        void WindowPageChange(object view);
        void Quit();
        void NewDocument(object document);
        void DocumentOpen(object document);
        void DocumentBeforeClose(object document, ref bool cancel);
        void MailMergeAfterMerge(object document);
        void MailMergeAfterRecordMerge(object document);
        void MailMergeBeforeMerge(object document, long startRecord, long endRecord, ref bool cancel);
        void MailMergeBeforeRecordMerge(object document, ref bool cancel);
        void MailMergeDataSourceLoad(object document);
        void MailMergeWizardSendToCustom(object document);
        void MailMergeWizardStateChange(object document, int fromState);
        void MailMergeDataSourceValidate(object document, ref bool handled);
        /// <summary>
        /// okToInsert here and bstrString in MailMergeGenerateBarcode are by reference, so a sink
        /// writes its answer or its string back through them.
        /// </summary>
        void MailMergeInsertBarcode(object document, ref bool okToInsert);
        void MailMergeRecipientListClose(object document);
        void MailMergeGenerateBarcode(object document, ref string bstrString);
        void MailMergeWizardFollowUpCustom(object document);
        /// <summary>
        /// BeforePrint is the one print event with a ref bool cancel; AfterPrint receives only the
        /// document.
        /// </summary>
        void BeforePrint(object document, ref bool cancel);
        void AfterPrint(object document);
        void ShowCatalogUI();
        void HideCatalogUI();
    }

    /// <summary>
    /// No Visio member takes ref bool cancel. Its QueryCancel members instead hand each sink a ref
    /// bool lpboolRet, and each has a matching Canceled member, for example QueryCancelUngroup with
    /// UngroupCanceled.
    /// </summary>
    [ComImport]
    [GuidAttribute("000D0B00-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IVisioApplicationEvents
    {
        /// <summary>
        /// MasterDeleteCanceled stands first, apart from its partner QueryCancelMasterDelete, the
        /// last member.
        /// </summary>
        void MasterDeleteCanceled(object master);
        void QueryCancelPageDelete(object page, ref bool lpboolRet);
        void PageDeleteCanceled(object page);
        void ShapeParentChanged(object shape);
        void BeforeShapeTextEdit(object shape);
        void ShapeExitedTextEdit(object shape);
        void QueryCancelSelectionDelete(object selection, ref bool lpboolRet);
        void SelectionDeleteCanceled(object selection);
        void QueryCancelUngroup(object selection, ref bool lpboolRet);
        void UngroupCanceled(object selection);
        void QueryCancelConvertToGroup(object selection, ref bool lpboolRet);
        void ConvertToGroupCanceled(object selection);
        void QueryCancelSuspend(object app, ref bool lpboolRet);
        void SuspendCanceled(object app);
        void BeforeSuspend(object app);
        void AfterResume(object app);
        /// <summary>
        /// OnKeystrokeMessageForAddon also answers through a ref bool lpboolRet, though it is not a
        /// QueryCancel member.
        /// </summary>
        void OnKeystrokeMessageForAddon(object msg, ref bool lpboolRet);
        void AppActivated(object App);
        void AppDeactivated(object App);
        void AppObjActivated(object App);
        void AppObjDeactivated(object App);
        void BeforeQuit(object App);
        void BeforeModal(object App);
        void AfterModal(object App);
        void WindowOpened(object Window);
        void SelectionChanged(object Window);
        void BeforeWindowClosed(object Window);
        void WindowActivated(object Window);
        void BeforeWindowSelDelete(object Window);
        void BeforeWindowPageTurn(object Window);
        void WindowTurnedToPage(object Window);
        void DocumentOpened(object Doc);
        void DocumentCreated(object Doc);
        void DocumentSaved(object Doc);
        void DocumentSavedAs(object Doc);
        void DocumentChanged(object Doc);
        void BeforeDocumentClose(object Doc);
        void StyleAdded(object Style);
        void StyleChanged(object Style);
        void BeforeStyleDelete(object Style);
        void MasterAdded(object Master);
        void MasterChanged(object Master);
        void BeforeMasterDelete(object Master);
        void PageAdded(object Page);
        void PageChanged(object Page);
        void BeforePageDelete(object Page);
        void ShapeAdded(object Shape);
        void BeforeSelectionDelete(object selection);
        void ShapeChanged(object Shape);
        void SelectionAdded(object selection);
        void BeforeShapeDelete(object Shape);
        void TextChanged(object Shape);
        void CellChanged(object Cell);
        void MarkerEvent(object App, long SequenceNum, string ContextString);
        void NoEventsPending(object App);
        void VisioIsIdle(object App);
        void MustFlushScopeBeginning(object App);
        void MustFlushScopeEnded(object App);
        void RunModeEntered(object Doc);
        void DesignModeEntered(object Doc);
        void BeforeDocumentSave(object Doc);
        void BeforeDocumentSaveAs(object Doc);
        void FormulaChanged(object Cell);
        void ConnectionsAdded(object Connects);
        void ConnectionsDeleted(object Connects);
        void EnterScope(object App, long nScopeID, string bstrDescription);
        /// <summary>
        /// ExitScope passes bErrOrCancelled by value along with the scope id and description that
        /// EnterScope also carries.
        /// </summary>
        void ExitScope(object App, long nScopeID, string bstrDescription, bool bErrOrCancelled);
        void QueryCancelQuit(object App, ref bool lpboolRet);
        void QuitCanceled(object App);
        void WindowChanged(object Window);
        void ViewChanged(object Window);
        void QueryCancelWindowClose(object Window, ref bool lpboolRet);
        void WindowCloseCanceled(object Window);
        void QueryCancelDocumentClose(object Doc, ref bool lpboolRet);
        void DocumentCloseCanceled(object Doc);
        void QueryCancelStyleDelete(object Style, ref bool lpboolRet);
        void StyleDeleteCanceled(object Style);
        void QueryCancelMasterDelete(object Master, ref bool lpboolRet);
    }

    /// <summary>
    /// The smallest interface here. New, Open and Quit carry no arguments and no member passes a
    /// map, so a sink that needs the map has to read it from the application object.
    /// </summary>
    [ComImport]
    [GuidAttribute("91848759-5033-4956-8E9C-B840F11C6045")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IMapPointApplicationEvents
    {
        void New();
        void Open();
        void Quit();
        /// <summary>
        /// saveAsUI is by value, so only cancel goes back to MapPoint; BeforeClose carries cancel
        /// alone.
        /// </summary>
        void BeforeSave(bool saveAsUI, ref bool cancel);
        void BeforeClose(ref bool cancel);
    }
}
