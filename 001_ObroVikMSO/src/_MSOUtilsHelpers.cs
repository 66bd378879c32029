/*
 * Declares COM interfaces through which managed code receives callbacks from form controls,
 * inspector windows, application objects and install-reference enumerators. Most carry
 * InterfaceIsIDispatch, so the caller reaches a managed implementation by DispId through
 * IDispatch::Invoke; member order inside those interfaces has no effect, but each DispId must
 * equal the one the source raises. IFormRegionStartup has no InterfaceType attribute, so it gets
 * the runtime's default dual layout, and the two install-reference interfaces are IUnknown-based;
 * for those three the declared method order is the vtable order. The interfaces hold no state and
 * only fix GUIDs, DispIds and parameter marshaling for COM interop.
 */
using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// ComImport makes the runtime treat this as an existing COM interface identified by the GUID
    /// below rather than a managed one, and ComVisible(false) keeps it out of this assembly's own
    /// type export. A sink class implements it and is connected to a control's event source
    /// elsewhere.
    /// </summary>
    [ComImport]
    [GuidAttribute("4C5992A5-6926-101B-9992-00000B65C6F9")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IMSFormsImageEvents
    {
        /// <summary>
        /// Calls are routed by this DispId, not by the method name, so renaming a member is
        /// harmless but changing the number stops the event from reaching it.
        /// </summary>
        [DispId(-600)]
        void Click();

        [DispId(-601)]
        void DblClick(object cancel);

        [DispId(-605)]
        void MouseDown(short button, short shift, float x, float y);

        [DispId(-606)]
        void MouseMove(short button, short shift, float x, float y);

        [DispId(-607)]
        void MouseUp(short button, short shift, float x, float y);

        /// <summary>
        /// All nine dispatch control interfaces declare Error with this same signature and DispId
        /// -608, so one shared handler can serve any of them.
        /// </summary>
        [DispId(-608)]
        void Error(short number, object description, long sCode, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string source, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string helpFile, long helpContext, object cancelDisplay);

        /// <summary>
        /// These DispIds are small positive numbers reused across every control interface in this
        /// group: 3 for BeforeDragOver and 4 for BeforeDropOrPaste.
        /// </summary>
        [DispId(3)]
        void BeforeDragOver(object cancel, object data, float x, float y, OBDELIXDragState dragState, object effect, short shift);

        [DispId(4)]
        void BeforeDropOrPaste(object cancel, OBDELIXAction action, object data, float x, float y, object effect, short shift);

    }

    /// <summary>
    /// Has the same members and DispIds as the image interface above, but a different GUID. The
    /// runtime chooses an interface by GUID, so the two cannot stand in for each other.
    /// </summary>
    [ComImport]
    [GuidAttribute("978C9E22-D4B0-11CE-BF2D-00AA003F40D0")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IMSFormsLabelControlEvents
    {
        [DispId(-600)]
        void Click();

        [DispId(-601)]
        void DblClick(object cancel);

        [DispId(-605)]
        void MouseDown(short button, short shift, float x, float y);

        [DispId(-606)]
        void MouseMove(short button, short shift, float x, float y);

        [DispId(-607)]
        void MouseUp(short button, short shift, float x, float y);

        [DispId(-608)]
        void Error(short number, object description, long sCode, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string source, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string helpFile, long helpContext, object cancelDisplay);

        [DispId(3)]
        void BeforeDragOver(object cancel, object data, float x, float y, OBDELIXDragState dragState, object effect, short shift);

        [DispId(4)]
        void BeforeDropOrPaste(object cancel, OBDELIXAction action, object data, float x, float y, object effect, short shift);
    }

    /// <summary>
    /// Unlike the click-driven controls above, this interface has no Click member. It adds Change
    /// at DispId 2, the three key events and DropButtonClick at 2002, which it shares with the
    /// combo box interface.
    /// </summary>
    [ComImport]
    [GuidAttribute("8BD21D12-EC42-11CE-9E0D-00AA006002F3")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IMSFormsTextBoxEvents
    {
        [DispId(2)]
        void Change();

        [DispId(-605)]
        void MouseDown(short button, short shift, float x, float y);

        [DispId(-606)]
        void MouseMove(short button, short shift, float x, float y);

        [DispId(-607)]
        void MouseUp(short button, short shift, float x, float y);

        /// <summary>
        /// keyCode here and keyAscii in KeyPress are declared as object, so the handler receives
        /// whatever variant the caller passes and must cast or convert it itself.
        /// </summary>
        [DispId(-602)]
        void KeyDown(object keyCode, short shift);

        [DispId(-603)]
        void KeyPress(object keyAscii);

        [DispId(-604)]
        void KeyUp(object keyCode, short shift);

        [DispId(-608)]
        void Error(short number, object description, long sCode, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string source, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string helpFile, long helpContext, object cancelDisplay);

        [DispId(3)]
        void BeforeDragOver(object cancel, object data, float x, float y, OBDELIXDragState dragState, object effect, short shift);

        [DispId(4)]
        void BeforeDropOrPaste(object cancel, OBDELIXAction action, object data, float x, float y, object effect, short shift);

        [DispId(-601)]
        void DblClick(object cancel);

        /// <summary>
        /// DispId 2002 is outside the negative stock range used for the mouse and key events, and
        /// only the text box and combo box interfaces declare it.
        /// </summary>
        [DispId(2002)]
        void DropButtonClick();
    }

    /// <summary>
    /// Declares the text box members plus Click. Because dispatch looks only at DispIds, Click can
    /// sit last without affecting routing.
    /// </summary>
    [ComImport]
    [GuidAttribute("8BD21D32-EC42-11CE-9E0D-00AA006002F3")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IMSFormsComboBoxEvents
    {
        [DispId(2)]
        void Change();

        [DispId(-605)]
        void MouseDown(short button, short shift, float x, float y);

        [DispId(-606)]
        void MouseMove(short button, short shift, float x, float y);

        [DispId(-607)]
        void MouseUp(short button, short shift, float x, float y);

        [DispId(-602)]
        void KeyDown(object keyCode, short shift);

        [DispId(-603)]
        void KeyPress(object keyAscii);

        [DispId(-604)]
        void KeyUp(object keyCode, short shift);

        [DispId(-608)]
        void Error(short number, object description, long sCode, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string source, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string helpFile, long helpContext, object cancelDisplay);

        [DispId(3)]
        void BeforeDragOver(object cancel, object data, float x, float y, OBDELIXDragState dragState, object effect, short shift);

        [DispId(4)]
        void BeforeDropOrPaste(object cancel, OBDELIXAction action, object data, float x, float y, object effect, short shift);

        [DispId(-601)]
        void DblClick(object cancel);

        [DispId(2002)]
        void DropButtonClick();

        /// <summary>
        /// Click here uses DispId -610, while the image, label and button interfaces use -600. A
        /// handler wired to one number is not called for events raised under the other.
        /// </summary>
        [DispId(-610)]
        void Click();
    }

    /// <summary>
    /// Matches the combo box interface except for DropButtonClick, which it omits.
    /// </summary>
    [ComImport]
    [GuidAttribute("8BD21D22-EC42-11CE-9E0D-00AA006002F3")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IMSFormsListBoxEvents
    {
        [DispId(2)]
        void Change();

        [DispId(-605)]
        void MouseDown(short button, short shift, float x, float y);

        [DispId(-606)]
        void MouseMove(short button, short shift, float x, float y);

        [DispId(-607)]
        void MouseUp(short button, short shift, float x, float y);

        [DispId(-602)]
        void KeyDown(object keyCode, short shift);

        [DispId(-603)]
        void KeyPress(object keyAscii);

        [DispId(-604)]
        void KeyUp(object keyCode, short shift);

        [DispId(-608)]
        void Error(short number, object description, long sCode, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string source, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string helpFile, long helpContext, object cancelDisplay);

        [DispId(3)]
        void BeforeDragOver(object cancel, object data, float x, float y, OBDELIXDragState dragState, object effect, short shift);

        [DispId(4)]
        void BeforeDropOrPaste(object cancel, OBDELIXAction action, object data, float x, float y, object effect, short shift);

        [DispId(-601)]
        void DblClick(object cancel);

        [DispId(-610)]
        void Click();
    }

    /// <summary>
    /// Has the same members as the check box interface below, including Click at -610, but a
    /// separate GUID.
    /// </summary>
    [ComImport]
    [GuidAttribute("8BD21D52-EC42-11CE-9E0D-00AA006002F3")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IMSFormsOptionButtonEvents
    {
        [DispId(2)]
        void Change();

        [DispId(-605)]
        void MouseDown(short button, short shift, float x, float y);

        [DispId(-606)]
        void MouseMove(short button, short shift, float x, float y);

        [DispId(-607)]
        void MouseUp(short button, short shift, float x, float y);

        [DispId(-602)]
        void KeyDown(object keyCode, short shift);

        [DispId(-603)]
        void KeyPress(object keyAscii);

        [DispId(-604)]
        void KeyUp(object keyCode, short shift);

        [DispId(-608)]
        void Error(short number, object description, long sCode, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string source, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string helpFile, long helpContext, object cancelDisplay);

        [DispId(3)]
        void BeforeDragOver(object cancel, object data, float x, float y, OBDELIXDragState dragState, object effect, short shift);

        [DispId(4)]
        void BeforeDropOrPaste(object cancel, OBDELIXAction action, object data, float x, float y, object effect, short shift);

        [DispId(-610)]
        void Click();

        [DispId(-601)]
        void DblClick(object cancel);
    }

    /// <summary>
    /// Has the same members and DispIds as the option button interface, but its own GUID, so a sink
    /// for one is not accepted where the other is requested.
    /// </summary>
    [ComImport]
    [GuidAttribute("8BD21D42-EC42-11CE-9E0D-00AA006002F3")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IMSFormsCheckBoxEvents
    {
        [DispId(2)]
        void Change();

        [DispId(-605)]
        void MouseDown(short button, short shift, float x, float y);

        [DispId(-606)]
        void MouseMove(short button, short shift, float x, float y);

        [DispId(-607)]
        void MouseUp(short button, short shift, float x, float y);

        [DispId(-602)]
        void KeyDown(object keyCode, short shift);

        [DispId(-603)]
        void KeyPress(object keyAscii);

        [DispId(-604)]
        void KeyUp(object keyCode, short shift);

        [DispId(-608)]
        void Error(short number, object description, long sCode, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string source, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string helpFile, long helpContext, object cancelDisplay);

        [DispId(3)]
        void BeforeDragOver(object cancel, object data, float x, float y, OBDELIXDragState dragState, object effect, short shift);

        [DispId(4)]
        void BeforeDropOrPaste(object cancel, OBDELIXAction action, object data, float x, float y, object effect, short shift);

        [DispId(-610)]
        void Click();

        [DispId(-601)]
        void DblClick(object cancel);
    }

    /// <summary>
    /// Declares no mouse or click events. Change uses 2, and the spin events take 5 and 6, numbers
    /// not used by the other control interfaces here.
    /// </summary>
    [ComImport]
    [GuidAttribute("79176FB2-B7F2-11CE-97EF-00AA006D2776")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IMSFormsSpinButtonEvents
    {
        [DispId(2)]
        void Change();

        [DispId(-602)]
        void KeyDown(object keyCode, short shift);

        [DispId(-603)]
        void KeyPress(object keyAscii);

        [DispId(-604)]
        void KeyUp(object keyCode, short shift);

        [DispId(-608)]
        void Error(short number, object description, long sCode, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string source, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string helpFile, long helpContext, object cancelDisplay);

        [DispId(3)]
        void BeforeDragOver(object cancel, object data, float x, float y, OBDELIXDragState dragState, object effect, short shift);

        [DispId(4)]
        void BeforeDropOrPaste(object cancel, OBDELIXAction action, object data, float x, float y, object effect, short shift);

        /// <summary>
        /// SpinUp and SpinDown take no arguments, so a handler that needs the resulting value has
        /// to read it back from the control.
        /// </summary>
        [DispId(5)]
        void SpinUp();

        [DispId(6)]
        void SpinDown();
    }

    /// <summary>
    /// Declares Click at -600 together with the full set of mouse and key events, but has no Change
    /// member.
    /// </summary>
    [ComImport]
    [GuidAttribute("7B020EC1-AF6C-11CE-9F46-00AA00574A4F")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IMSFormsButtonEvents
    {
        [DispId(-600)]
        void Click();

        [DispId(-601)]
        void DblClick(object cancel);

        [DispId(-605)]
        void MouseDown(short button, short shift, float x, float y);

        [DispId(-606)]
        void MouseMove(short button, short shift, float x, float y);

        [DispId(-607)]
        void MouseUp(short button, short shift, float x, float y);

        [DispId(-602)]
        void KeyDown(object keyCode, short shift);

        [DispId(-603)]
        void KeyPress(object keyAscii);

        [DispId(-604)]
        void KeyUp(object keyCode, short shift);

        [DispId(-608)]
        void Error(short number, object description, long sCode, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string source, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string helpFile, long helpContext, object cancelDisplay);

        [DispId(3)]
        void BeforeDragOver(object cancel, object data, float x, float y, OBDELIXDragState dragState, object effect, short shift);

        [DispId(4)]
        void BeforeDropOrPaste(object cancel, OBDELIXAction action, object data, float x, float y, object effect, short shift);

    }

    /// <summary>
    /// Shares Change at DispId 2 with the other value controls and adds Scroll at 7. Neither event
    /// carries the new position.
    /// </summary>
    [ComImport]
    [GuidAttribute("7B020EC2-AF6C-11CE-9F46-00AA00574A4F")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IMSFormsScrollBarEvents
    {
        /// <summary>
        /// DispId 7 is used only by this interface in the file.
        /// </summary>
        [DispId(7)]
        void Scroll();

        [DispId(-602)]
        void KeyDown(object keyCode, short shift);

        [DispId(-603)]
        void KeyPress(object keyAscii);

        [DispId(-604)]
        void KeyUp(object keyCode, short shift);

        [DispId(-608)]
        void Error(short number, object description, long sCode, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string source, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string helpFile, long helpContext, object cancelDisplay);

        [DispId(3)]
        void BeforeDragOver(object cancel, object data, float x, float y, OBDELIXDragState dragState, object effect, short shift);

        [DispId(4)]
        void BeforeDropOrPaste(object cancel, OBDELIXAction action, object data, float x, float y, object effect, short shift);

        [DispId(2)]
        void Change();
    }

    /// <summary>
    /// Has a single member, so a sink for it receives only NewInspector calls.
    /// </summary>
    [ComImport]
    [GuidAttribute("00063079-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IInspectorsEvents
    {
        /// <summary>
        /// The new inspector arrives as a plain object, so the handler must cast it before use.
        /// </summary>
        [DispId(61441)]
        void NewInspector(object inspector);

    }

    /// <summary>
    /// Activate, Deactivate and Close reuse the DispIds 61441, 61446 and 61448 of the extended
    /// interface below, so a source can dispatch those three calls to either interface by number.
    /// </summary>
    [ComImport]
    [GuidAttribute("0006307D-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IInspectorEvents
    {
        [DispId(61441)]
        void Activate();

        [DispId(61446)]
        void Deactivate();

        [DispId(61448)]
        void Close();
    }

    /// <summary>
    /// Extends the members above with the four Before calls and PageChange, under a different GUID.
    /// These members return int, unlike the void members of the plain interface.
    /// </summary>
    [ComImport]
    [GuidAttribute("0006302A-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IInspectorEvents_10
    {
        /// <summary>
        /// The int result is handed back to the dispatching caller as the call's return value.
        /// </summary>
        [DispId(61441)]
        int Activate();

        [DispId(61446)]
        int Deactivate();
        // Fired when inspector is closed.
        [DispId(61448)]
        int Close();
        /// <summary>
        /// cancel is passed by reference, so a value the handler assigns is copied back to the
        /// caller after the call. BeforeMinimize, BeforeMove and BeforeSize use the same pattern
        /// under DispIds 64018 to 64020.
        /// </summary>
        [DispId(64017)]
        int BeforeMaximize(ref bool cancel);

        [DispId(64018)]
        int BeforeMinimize(ref bool cancel);

        [DispId(64019)]
        int BeforeMove(ref bool cancel);

        [DispId(64020)]
        int BeforeSize(ref bool cancel);

        /// <summary>
        /// activePageName is marshaled as a BSTR by reference, so a new string the handler assigns
        /// is written back to the caller.
        /// </summary>
        [DispId(64500)]
        void PageChange([MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string activePageName);
    }

    /// <summary>
    /// With no InterfaceType attribute this interface defaults to dual, so COM may also call it
    /// through the vtable. The four methods must stay in this order, because reordering them would
    /// shift vtable slots even though the DispIds stay the same. It is internal and, unlike the
    /// event interfaces, has no ComVisible(false).
    /// </summary>
    [ComImport]
    [GuidAttribute("00063059-0000-0000-C000-000000000046")]
    internal interface IFormRegionStartup
    {
        /// <summary>
        /// The return value is marshaled as UnmanagedType.Struct, meaning a VARIANT, so any boxed
        /// value returned from a managed implementation is converted into one. Every parameter is
        /// marked In, so nothing is copied back to the caller.
        /// </summary>
        [DispId(64310)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object GetFormRegionStorage([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string formRegionName, [System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)] object item, [System.Runtime.InteropServices.In] int lcid, [System.Runtime.InteropServices.In] OBDELIXOlFormRegionMode formRegionMode, [System.Runtime.InteropServices.In] OBDELIXOlFormRegionSize formRegionSize);

        /// <summary>
        /// formRegion is marshaled as a raw interface pointer, not specifically IDispatch, and is
        /// handed over before the region is displayed.
        /// </summary>
        [DispId(64317)]
        void BeforeFormRegionShow([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] object formRegion);

        /// <summary>
        /// Takes only the region name and lcid, with no item or mode, and returns a VARIANT like
        /// GetFormRegionStorage.
        /// </summary>
        [DispId(64563)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object GetFormRegionManifest([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string formRegionName, [System.Runtime.InteropServices.In] int lcid);

        /// <summary>
        /// The icon argument selects which icon is requested, and the result is again returned as a
        /// VARIANT.
        /// </summary>
        [DispId(64564)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object GetFormRegionIcon([System.Runtime.InteropServices.In] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string formRegionName, [System.Runtime.InteropServices.In] int lcid, [System.Runtime.InteropServices.In] OBDELIXOlFormRegionIcon icon);
    }


    /// <summary>
    /// Uses the Guid and InterfaceType short attribute names; they are the same attributes spelled
    /// out on the interfaces above. DispIds 1 through 12 follow declaration order here, but only
    /// the numbers affect routing.
    /// </summary>
    [ComImport]
    [Guid("F5D15700-E9D8-11D1-B0DF-00C04FA30A8B")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IFrontPageApplicationEvents
    {
        [DispId(1)]
        void OnWebNew(object web);

        [DispId(2)]
        void OnWebOpen(object web);

        /// <summary>
        /// cancel is a ref bool, so the handler's assignment is returned to the caller. OnPageClose
        /// and OnBeforePageSave follow the same pattern.
        /// </summary>
        [DispId(3)]
        void OnWebClose(object web, ref bool cancel);
        
        /// <summary>
        /// destination is the only string parameter in this interface. Its LPWStr attribute sets
        /// how the runtime marshals it.
        /// </summary>
        [DispId(4)]
        void OnBeforeWebPublish(object web, [MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)] string destination, ref bool cancel);

        [DispId(5)]
        void OnAfterWebPublish(object web, ref bool success);
        
        [DispId(6)]
        void OnPageNew(object pageWindow);

        [DispId(7)] 
        void OnPageOpen(object pageWindow);

        [DispId(8)] 
        void OnPageClose(object pageWindow, ref bool cancel);

        /// <summary>
        /// This method has two by-reference flags, saveAsUI and cancel, and the caller can read
        /// both back after the handler returns.
        /// </summary>
        [DispId(9)] 
        void OnBeforePageSave(object pageWindow, ref bool saveAsUI, ref bool cancel);
        
        [DispId(10)]
        void OnAfterPageSave(object pageWindow, ref bool success);

        [DispId(11)]
        void WindowActivate(object webWindow);

        [DispId(12)]
        void WindowDeactivate(object webWindow);    
    }

    /// <summary>
    /// Each document and window argument is marked In with Interface marshaling, so it reaches the
    /// handler as a COM object reference and nothing is copied back.
    /// </summary>
    [ComImport]
    [Guid("096CD72D-0786-11D1-95FA-0080C78EE3BB")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IInfoPathApplicationEvents
    {
        [DispId(1)]
        void WindowActivate(
            [In, MarshalAs(UnmanagedType.Interface)] object document,
            [In, MarshalAs(UnmanagedType.Interface)] object window);

        [DispId(2)]
        void WindowDeactivate(
            [In, MarshalAs(UnmanagedType.Interface)] object document,
            [In, MarshalAs(UnmanagedType.Interface)] object window);

        [DispId(3)]
        void WindowSize(
            [In, MarshalAs(UnmanagedType.Interface)] object document,
            [In, MarshalAs(UnmanagedType.Interface)] object window);
        
        /// <summary>
        /// fCancel is marked both In and Out, so the caller's value arrives on entry and the
        /// handler's final value is returned. XDocumentBeforePrint and XDocumentBeforeSave use the
        /// same shape.
        /// </summary>
        [DispId(4)]
        void XDocumentBeforeClose(
            [In, MarshalAs(UnmanagedType.Interface)] object document, [In, Out] ref bool fCancel);
        
        [DispId(5)]
        void XDocumentBeforePrint(       
            [In, MarshalAs(UnmanagedType.Interface)] object document, [In, Out] ref bool fCancel);
        
        [DispId(6)]
        void XDocumentBeforeSave(
            [In, MarshalAs(UnmanagedType.Interface)] object document, [In, Out] ref bool fCancel);
               
        [DispId(7)]
        void NewXDocument([In, MarshalAs(UnmanagedType.Interface)] object document);
        
        [DispId(8)]
        void XDocumentOpen([In, MarshalAs(UnmanagedType.Interface)] object document);

        [DispId(9)]
        void Quit();

        /// <summary>
        /// XDocumentChange takes no document argument, so a handler cannot tell from this call
        /// alone which document changed.
        /// </summary>
        [DispId(10)]
        void XDocumentChange();
    }

    /// <summary>
    /// This is an IUnknown-only interface, so calls go purely through the vtable and the declared
    /// order is binding. It is internal and has a single member.
    /// </summary>
    [ComImport]
    [Guid("56B1A988-7C0C-4AA2-8639-C3EB5A90226F")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    internal interface IInstallReferenceEnum
    {
        /// <summary>
        /// PreserveSig makes the raw HRESULT come back as this int instead of being turned into an
        /// exception. Callers must check it themselves, for example stopping enumeration on any
        /// nonzero value before touching ppRefItem.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
        int GetNextInstallReferenceItem([MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)] out IInstallReferenceItem ppRefItem, Int32 dwFlags, IntPtr pvReserved);
    }

    /// <summary>
    /// Also IUnknown-based and internal. An instance is obtained only through the out parameter of
    /// the enumerator's method above.
    /// </summary>
    [ComImport]
    [Guid("582DAC66-E678-449F-ABA6-6FAAEC8A9394")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    internal interface IInstallReferenceItem
    {
        /// <summary>
        /// ppRefData comes back as a raw IntPtr that the marshaler does not interpret, so the
        /// caller must read the referenced data with Marshal methods. As with the enumerator, the
        /// int is the unconverted HRESULT.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig)]
        int GetReference(out IntPtr ppRefData, uint dwFlags, IntPtr pvReserved);
    }
}
