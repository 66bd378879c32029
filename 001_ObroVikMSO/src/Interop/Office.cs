// The Office contracts that the framework calls or implements without an interop assembly:
// command bars, the ribbon, custom task panes, document properties, the Outlook inspector, OLE
// windows, pictures and the MAPI session. Declared by the framework itself as in
// _MSOUtilsHelpers.cs and _CustomTaskPane.cs; the IIDs are Office's, the members are those the
// framework uses. A host (or its stand-in) hands the framework objects that implement them.
using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Values as Office's, since they go to CommandBarControls.Add and FindControl unchanged.
    /// </summary>
    public enum MsoControlType
    {
        msoControlCustom = 0,
        msoControlButton = 1,
        msoControlEdit = 2,
        msoControlDropdown = 3,
        msoControlComboBox = 4,
        msoControlPopup = 10
    }

    public enum MsoControlOLEUsage
    {
        msoControlOLEUsageNeither = 0
    }

    /// <summary>
    /// The object kind that Word's OrganizerCopy and OrganizerDelete take; CommandBars is 2.
    /// </summary>
    public enum MsoOrganizerObject
    {
        msoOrganizerObjectCommandBars = 2
    }

    [ComImport]
    [GuidAttribute("000C0302-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface _ICommandBars
    {
        ICommandBar Add(object Name, object Position, object MenuBar, object Temporary);
        int Count { get; }
        /// <summary>
        /// Index is 1-based, or the bar's name.
        /// </summary>
        ICommandBar this[object Index] { get; }
        ICommandBarControl FindControl(object Type, object Id, object Tag, object Visible);
    }

    /// <summary>
    /// What a host's CommandBars property returns; the same interface as _ICommandBars.
    /// </summary>
    [ComImport]
    [GuidAttribute("000C0302-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface ICommandBars : _ICommandBars
    {
    }

    [ComImport]
    [GuidAttribute("000C0304-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface ICommandBar
    {
        string Name { get; }
        bool BuiltIn { get; }
        OBDELIXMsoBarType Type { get; }
        bool Enabled { get; set; }
        bool Visible { get; set; }
        OBDELIXMsoBarProtection Protection { get; set; }
        ICommandBarControls Controls { get; }
        ICommandBarControl FindControl(object Type, object Id, object Tag, object Visible, object Recursive);
        void Delete();
    }

    [ComImport]
    [GuidAttribute("000C0306-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface ICommandBarControls
    {
        /// <summary>
        /// Type or Id names the control to add; Before is the 1-based position, Missing appends.
        /// </summary>
        ICommandBarControl Add(object Type, object Id, object Parameter, object Before, object Temporary);
        int Count { get; }
        ICommandBarControl this[object Index] { get; }
    }

    [ComImport]
    [GuidAttribute("000C0308-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface ICommandBarControl
    {
        int Id { get; }
        int Index { get; }
        MsoControlType Type { get; }
        ICommandBar Parent { get; }
        string Tag { get; set; }
        string OnAction { get; set; }
        bool Visible { get; set; }
        int Width { get; set; }
        void Move(object Bar, object Before);
        void Delete(object Temporary);
    }

    /// <summary>
    /// The host raises Click on every button that carries the clicked control's Tag.
    /// </summary>
    public delegate void _CommandBarButtonEvents_ClickEventHandler(ICommandBarButton Ctrl, ref bool CancelDefault);

    [ComImport]
    [GuidAttribute("000C030E-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface ICommandBarButton : ICommandBarControl
    {
        bool BuiltInFace { get; set; }
        int FaceId { get; set; }
        OBDELIXMsoCommandBarButtonHyperlinkType HyperlinkType { get; set; }
        string ShortcutText { get; set; }
        OBDELIXMsoButtonState State { get; set; }
        OBDELIXMsoButtonStyle Style { get; set; }
        IPictureDisp Picture { get; set; }
        IPictureDisp Mask { get; set; }
        void PasteFace();
        event _CommandBarButtonEvents_ClickEventHandler Click;
    }

    [ComImport]
    [GuidAttribute("000C030A-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface ICommandBarPopup : ICommandBarControl
    {
        ICommandBar CommandBar { get; }
        ICommandBarControls Controls { get; }
    }

    [ComImport]
    [GuidAttribute("000C030C-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface ICommandBarComboBox : ICommandBarControl
    {
    }

    [ComImport]
    [GuidAttribute("000C0352-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface ICommandBarsEvents
    {
        void OnUpdate();
    }

    /// <summary>
    /// The host asks the add-in for its ribbon XML once per ribbon type (e.g. "Microsoft.Outlook.Mail.Read").
    /// </summary>
    [ComImport]
    [GuidAttribute("000C0396-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IRibbonExtensibility
    {
        string GetCustomUI(string RibbonID);
    }

    [ComImport]
    [GuidAttribute("000C03A7-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IRibbonUI
    {
        void Invalidate();
        void InvalidateControl(string ControlID);
    }

    [ComImport]
    [GuidAttribute("000C0395-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IRibbonControl
    {
        string Id { get; }
        /// <summary>
        /// The window the control sits in: an explorer, an inspector, a document window.
        /// </summary>
        object Context { get; }
    }

    [ComImport]
    [GuidAttribute("000C033E-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface ICustomTaskPaneConsumer
    {
        void CTPFactoryAvailable(ICTPFactory CTPFactoryInst);
    }

    [ComImport]
    [GuidAttribute("000C033D-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface ICTPFactory
    {
        /// <summary>
        /// Creates a pane hosting the control registered under CTPAxID in the given window (the
        /// active one when Missing).
        /// </summary>
        CustomTaskPane CreateCTP(string CTPAxID, string CTPTitle, object CTPParentWindow);
    }

    /// <summary>
    /// A task pane as the host hands it out: its properties and its two events.
    /// </summary>
    [ComImport]
    [GuidAttribute("000C033B-0000-0000-C000-000000000046")]
    [ComVisible(false)]
    public interface CustomTaskPane : _CustomTaskPane, _CustomTaskPaneEvents_Event
    {
    }

    /// <summary>
    /// The source interface a task pane raises its events through.
    /// </summary>
    [ComImport]
    [GuidAttribute("000C033C-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface _CustomTaskPaneEvents
    {
        void VisibleStateChange(CustomTaskPane CustomTaskPaneInst);
        void DockPositionStateChange(CustomTaskPane CustomTaskPaneInst);
    }

    [ComImport]
    [GuidAttribute("2DF8D04D-5BFA-101B-BDE5-00AA0044DE52")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IDocumentProperties
    {
        /// <summary>
        /// Index is 1-based, or the property's name; an unknown name throws.
        /// </summary>
        IDocumentProperty this[object Index] { get; }
    }

    [ComImport]
    [GuidAttribute("2DF8D04E-5BFA-101B-BDE5-00AA0044DE52")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IDocumentProperty
    {
        string Name { get; }
        object Value { get; }
    }

    /// <summary>
    /// An Outlook inspector window; the IID is the one the framework queries the active window for.
    /// </summary>
    [ComImport]
    [GuidAttribute("00063005-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IOlInspector
    {
        ICommandBars CommandBars { get; }
    }

    [ComImport]
    [GuidAttribute("00000114-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)]
    [ComVisible(false)]
    public interface IOLEWindow
    {
        void GetWindow(out IntPtr phwnd);
    }

    [ComImport]
    [GuidAttribute("7BF80981-BF32-101A-8BBB-00AA00300CAB")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IPictureDisp
    {
        /// <summary>
        /// The picture's GDI handle (an HBITMAP for a bitmap).
        /// </summary>
        [DispId(0)]
        int Handle { get; }
    }

    /// <summary>
    /// The picture object that MSForms controls hand out; the same interface as IPictureDisp.
    /// </summary>
    [ComImport]
    [GuidAttribute("7BF80981-BF32-101A-8BBB-00AA00300CAB")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface StdPicture : IPictureDisp
    {
    }

    /// <summary>
    /// Outlook's page in the Options and folder Properties dialogs; the dialog reads Dirty and calls
    /// Apply when the user confirms.
    /// </summary>
    [ComImport]
    [GuidAttribute("0006307E-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IPropertyPage
    {
        bool Dirty { get; }
        void Apply();
        void GetPageInfo(ref string helpFile, ref int helpContext);
    }

    /// <summary>
    /// Slot order must match the native vtable, up to the last method the framework calls.
    /// </summary>
    [ComImport, Guid("00020300-0000-0000-C000-000000000046"),
     InterfaceType(ComInterfaceType.InterfaceIsIUnknown), ComVisible(false)]
    internal interface IMAPISession
    {
        [PreserveSig]int GetLastError([In] int hResult, [In] uint ulFlags, [Out] out IntPtr lppMAPIError);
        [PreserveSig]int GetMsgStoresTable([In] uint ulFlags, [Out] out IntPtr lppTable);
        [PreserveSig]int OpenMsgStore([In] uint ulUIParam, [In] uint cbEntryID, [In] IntPtr lpEntryID,
            [In] ref Guid lpInterface, [In] uint ulFlags, [Out] out IntPtr lppMDB);
        [PreserveSig]int OpenAddressBook([In] uint ulUIParam, [In] IntPtr lpInterface, [In] uint ulFlags, [Out] out IntPtr lppAdrBook);
        [PreserveSig]int OpenProfileSection([In] IntPtr lpUID, [In] IntPtr lpInterface, [In] uint ulFlags, [Out] out IntPtr lppProfSect);
        [PreserveSig]int GetStatusTable([In] uint ulFlags, [Out] out IntPtr lppTable);
        [PreserveSig]int OpenEntry([In] uint cbEntryID, [In] IntPtr lpEntryID, [In] IntPtr lpInterface, [In] uint ulFlags,
            [Out] out uint lpulObjType, [Out] out IntPtr lppUnk);
        [PreserveSig]int CompareEntryIDs([In] uint cbEntryID1, [In] IntPtr lpEntryID1, [In] uint cbEntryID2, [In] IntPtr lpEntryID2,
            [In] uint ulFlags, [Out] out uint lpulResult);
        [PreserveSig]int Advise([In] uint cbEntryID, [In] IntPtr lpEntryID, [In] uint ulEventMask, [In] IntPtr lpAdviseSink,
            [Out] out uint lpulConnection);
        [PreserveSig]int Unadvise([In] uint ulConnection);
        [PreserveSig]int MessageOptions([In] uint ulUIParam, [In] uint ulFlags, [In] IntPtr lpszAdrType, [In] IntPtr lpMessage);
        [PreserveSig]int QueryDefaultMessageOpt([In] IntPtr lpszAdrType, [In] uint ulFlags, [Out] out uint lpcValues, [Out] out IntPtr lppOptions);
        [PreserveSig]int EnumAdrTypes([In] uint ulFlags, [Out] out uint lpcAdrTypes, [Out] out IntPtr lpppszAdrTypes);
        [PreserveSig]int QueryIdentity([Out] out uint lpcbEntryID, [Out] out IntPtr lppEntryID);
        [PreserveSig]int Logoff([In] uint ulUIParam, [In] uint ulFlags, [In] uint ulReserved);
    }
}
