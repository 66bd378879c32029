/*
 * Places the add-in's command bar controls into the host's command bars and keeps them in step
 * with per-control registry records under the add-in's "Controls" key. InternalAddControl finds a
 * host control by tag or Id, deletes it when its Id no longer matches, checks the registry to
 * decide whether a new one must be added, adds it at the position GetControlPosition computes, and
 * then binds the wrapper and calls SetProperties. For popups, InternalAddControl calls itself once
 * per child, passing the popup as the parent, while ClearPopup and DeletePopupInPublisher walk a
 * popup's children to remove stale host controls. InternalAddBuiltInControl binds wrappers to
 * controls the host already has, and GetExcelVersion and IndexOfStartUp are small standalone
 * helpers.
 */
using System;

namespace ObroVik.MSO
{
    //***************************************************************************

    /// <summary>
    ///   The OBDELIXAddinModule object provides the entry point for an add-in.
    ///   You must have one such object in your add-in. OBDELIXAddinModule implements
    ///   <see href="http://msdn.microsoft.com/en-us/library/aa223579.aspx"> IDTExtensibility2 </see>, so your add-in can act as an Office COM add-in. 
    /// </summary>
    [System.ComponentModel.ToolboxItem(false)]
    [System.Runtime.InteropServices.GuidAttribute("8373210C-24AF-4561-9AE9-C829C4922415")]
    [System.Runtime.InteropServices.ComVisible(true)]
    [System.ComponentModel.Designer(typeof(ObroVik.MSO.AddinModuleDesigner), typeof(System.ComponentModel.Design.IRootDesigner))]
    public partial class OBDELIXAddinModule :
        System.ComponentModel.Component, Extensibility.IDTExtensibility2, ICustomTaskPaneConsumer, IRibbonExtensibility, 
            IFormRegionStartup, System.Runtime.InteropServices.UCOMIConnectionPointContainer, System.Runtime.InteropServices.UCOMIEnumConnectionPoints
    {

        /// <summary>
        /// Binds one wrapper control to a host control on commandBar, or inside commandBarPopup's
        /// submenu when that argument is non-null. When checkRegistry is true, an existing registry
        /// record for the control's tag can stop a new host control from being added; forceUpdate
        /// is only passed on to SetProperties. Exceptions raised inside the try, including the ones
        /// this method throws for wrong control kinds, go to DoError instead of reaching the
        /// caller.
        /// </summary>
        internal void InternalAddControl(OBDELIXCommandBarControl control, OBDELIXCommandBar commandBar,
            OBDELIXCommandBarPopup commandBarPopup, bool checkRegistry, bool forceUpdate)
        {
            // This check sits before the try, so its exception reaches the caller directly instead
            // of going through DoError.
            if (applicationType == OBDELIXOfficeHostApp.ohaMapPoint)
            {
                throw new Exception("Can't add a control to MS MapPoint.");
            }
            // A bar that has no host object yet makes the whole call a no-op: nothing is looked
            // up, added or written to the registry.
            if ((commandBar == null) || (commandBar.CommandBarObj == null)) return;
            ICommandBar cmdBar = commandBar.CommandBarObj as ICommandBar;

            try
            {
                // A null control type marks a plain OBDELIXCommandBarControl, which is placed by Id
                // alone. Typed controls go through the switch below.
                if (control._ControlType == null)
                {
                    #region OBDELIXCommandBarControl
                    ICommandBarControl controlObj = null;
                    try
                    {
                        // With an Id above 1 the control is looked up and re-added if needed. With
                        // an Id of 1 or less (the else branch at the end of this region), any host
                        // control still carrying this tag is deleted together with its registry
                        // record, and nothing is added.
                        if (control._Id > 1)
                        {
                            // These two locals remember where a stale control sat, so its
                            // replacement can go back into the same parent at the same index. A
                            // null bar or an index of 0 means there is no remembered spot.
                            int BeforeCtrlIndex = 0;
                            ICommandBar BeforeCmdBar = null;
                            // The tag is searched in this bar first and then in all bars, so a
                            // control the user moved to another bar is still found.
                            controlObj = FindControlObj(cmdBar, Type.Missing, control._ControlTag) as ICommandBarControl;
                            if (controlObj == null)
                            {
                                controlObj = FindControlObj(Type.Missing, control._ControlTag) as ICommandBarControl;
                            }
                            if (controlObj != null)
                            {
                                // The tag matches but the Id has changed. The tag's registry
                                // record is removed, the old parent and index are saved, and the
                                // old host control is deleted so that a control with the new Id
                                // can be added in its place.
                                if (control._Id != controlObj.Id)
                                {
                                    try
                                    {
                                        // CreateKey opens the Controls key or creates it.
                                        // DeleteSubKey with false as its second argument does not
                                        // throw when the subkey is missing, and any other failure
                                        // is ignored by the empty catch.
                                        using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.
                                            CreateKey(GetRegKey(applicationType, progID) + "\\" + "Controls"))
                                        {
                                            if (key.CurrentKey != null)
                                            {
                                                key.CurrentKey.DeleteSubKey(control._ControlTag, false);
                                            }
                                        }
                                    }
                                    catch
                                    { }

                                    // Parent and Index are read before Delete, because they are
                                    // needed afterwards to put the replacement back in the same
                                    // place.
                                    BeforeCmdBar = controlObj.Parent;
                                    BeforeCtrlIndex = controlObj.Index;
                                    controlObj.Delete(false);
                                    controlObj = null;
                                }
                                else
                                {
                                    // The Id matches. Only when applicationType is ohaPublisher, a
                                    // record whose InPublisherPresent value is 0 causes the host
                                    // control to be deleted, so it is re-created below. A missing
                                    // value reads as 1 and keeps the control.
                                    if (applicationType == OBDELIXOfficeHostApp.ohaPublisher)
                                    {
                                        try
                                        {
                                            using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.
                                                CreateKey(GetRegKey(applicationType, progID) + "\\" + "Controls" + "\\" + control._ControlTag))
                                            {
                                                if ((key.CurrentKey != null) && ((int)key.CurrentKey.GetValue("InPublisherPresent", 1) == 0))
                                                {
                                                    controlObj.Delete(false);
                                                    controlObj = null;
                                                }
                                            }
                                        }
                                        catch
                                        { }
                                    }
                                }
                            }
                            // No host control is left at this point, either because none was found
                            // or because the steps above deleted it, so the code decides whether
                            // to add one.
                            if (controlObj == null)
                            {
                                // createButton set to true means "do not add": the Add calls below
                                // run only while it stays false. With checkRegistry false it is
                                // never set, so an add is always tried.
                                bool createButton = false;
                                if (checkRegistry)
                                {
                                    try
                                    {
                                        using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.
                                            CreateKey(GetRegKey(applicationType, progID) + "\\" + "Controls"))
                                        {
                                            if (key.CurrentKey != null)
                                            {
                                                using (OBDELIXRegistry key2 = 
                                                    OBDELIXRegistry.OpenSubKey(key, control._ControlTag, false))
                                                {
                                                    // Any record under the tag blocks the add. For
                                                    // example, a tag that has a subkey under Controls
                                                    // sets createButton to true, and the code then only
                                                    // looks at whether the Publisher exception applies.
                                                    if (key2.CurrentKey != null)
                                                    {
                                                        createButton = true;
                                                        // Under ohaPublisher, a record with
                                                        // InPublisherPresent equal to 1, or with no such
                                                        // value, clears the flag again and the control is
                                                        // re-added. A record holding any other value keeps
                                                        // it blocked.
                                                        if (applicationType == OBDELIXOfficeHostApp.ohaPublisher &&
                                                            ((int)key2.CurrentKey.GetValue("InPublisherPresent", 1) == 1))
                                                        {
                                                            createButton = false;
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                    catch
                                    { }
                                }
                                if (!createButton)
                                {
                                    // When a stale control was deleted above, its replacement goes
                                    // into the saved parent at the saved index. Before, BeforeID
                                    // and AfterID are not used in that case.
                                    if (!((BeforeCmdBar == null) || (BeforeCtrlIndex == 0)))
                                    {
                                        try
                                        {
                                            if (BeforeCmdBar.Controls != null)
                                            {
                                                controlObj = BeforeCmdBar.Controls.Add(Type.Missing, control._Id,
                                                    control._Parameter, BeforeCtrlIndex == 0 ? Type.Missing : (object)BeforeCtrlIndex,
                                                    control.Temporary) as ICommandBarControl;
                                            }
                                        }
                                        catch
                                        { }
                                    }
                                    else
                                    {
                                        // Without a saved spot, the position comes from
                                        // GetControlPosition. A result of 0 is turned into
                                        // Type.Missing, so no Before argument is passed to Add.
                                        int controlPos = 0;
                                        if (commandBarPopup != null)
                                        {
                                            try
                                            {
                                                // When the parent popup's ControlObj is not an
                                                // ICommandBarPopup, cbp is null and reading Controls
                                                // throws. The empty catch then leaves controlObj
                                                // null, and the wrapper is not bound.
                                                ICommandBarPopup cbp = commandBarPopup.ControlObj as ICommandBarPopup;
                                                if (cbp.Controls != null)
                                                {
                                                    controlPos = GetControlPosition(cbp.CommandBar, control);
                                                    controlObj = cbp.Controls.Add(Type.Missing, control._Id,
                                                        control._Parameter, controlPos == 0 ? Type.Missing : (object)controlPos,
                                                        control.Temporary) as ICommandBarControl;
                                                }
                                            }
                                            catch
                                            { }
                                        }
                                        else
                                        {
                                            try
                                            {
                                                if (cmdBar.Controls != null)
                                                {
                                                    controlPos = GetControlPosition(cmdBar, control);
                                                    controlObj = cmdBar.Controls.Add(Type.Missing, control._Id,
                                                        control._Parameter, controlPos == 0 ? Type.Missing : (object)controlPos,
                                                        control.Temporary) as ICommandBarControl;
                                                }
                                            }
                                            catch
                                            { }
                                        }
                                    }
                                }
                            }
                            // Binding happens only when a host control exists, whether it was kept
                            // or newly added. SetProperties receives the add-in's registry key
                            // path and the forceUpdate flag.
                            if (controlObj != null)
                            {
                                control.AddinModule = this;
                                control.ControlObj = controlObj;
                                control.SetProperties(GetRegKey(applicationType, progID), forceUpdate);
                            }
                        }
                        else
                        {
                            // An Id of 1 or less: a host control found anywhere by tag is deleted
                            // and its registry record removed, and no replacement is added in this
                            // branch.
                            controlObj = FindControlObj(Type.Missing, control._ControlTag) as ICommandBarControl;
                            if (controlObj != null)
                            {
                                try
                                {
                                    using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.
                                        CreateKey(GetRegKey(applicationType, progID) + "\\" + "Controls"))
                                    {
                                        if (key.CurrentKey != null)
                                        {
                                            key.CurrentKey.DeleteSubKey(control._ControlTag, false);
                                        }
                                    }
                                }
                                catch
                                { }
                                controlObj.Delete(false);
                                controlObj = null;
                            }
                        }
                    }
                    finally
                    {
                        // Drops the local reference to the host control whether or not the block
                        // above threw.
                        controlObj = null;
                    }
                    #endregion
                }
                else switch ((MsoControlType)control._ControlType)
                {
                    #region msoControlCustom
                    // A custom control is placed only when ControlAdapterClass is set and the
                    // advanced wrapper holds a Control. Placing it into a built-in bar throws to
                    // DoError, while failures inside UpdateControlObj are ignored.
                    case MsoControlType.msoControlCustom:
                        if ((ControlAdapterClass != null) && ((control as OBDELIXCommandBarAdvancedControl).Control != null))
                        {
                            if (commandBar.BuiltIn)
                            {
                                throw new ApplicationException(
                                "The OBDELIXCommandBarAdvancedControl cannot be placed into the built-in commandbar.");
                            }
                            try
                            {
                                control.UpdateControlObj(this);
                            }
                            catch
                            { }

                        }
                        break;
                    #endregion
                    #region msoControlButton
                    // Follows the same steps as the plain control, with three differences. The
                    // lookup also matches on control type. Add receives the control type instead
                    // of an Id when the Id is 1 or less. The result must be a button.
                    case MsoControlType.msoControlButton:
                        #region OBDELIXCommandBarButton
                        {
                            ICommandBarControl controlObj = null;
                            try
                            {
                                int BeforeCtrlIndex = 0;
                                ICommandBar BeforeCmdBar = null;
                                // Both searches pass the control type along with the tag, so a
                                // control of another kind with the same tag is not matched.
                                controlObj = FindControlObj(cmdBar, control._ControlType, control._ControlTag) as ICommandBarControl;
                                if (controlObj == null)
                                {
                                    controlObj = FindControlObj(control._ControlType, control._ControlTag) as ICommandBarControl;
                                }
                                if (controlObj != null)
                                {
                                    // The Id changed: the record is removed, the old position is
                                    // saved, and the old control is deleted, as in the
                                    // plain-control branch.
                                    if (control._Id != controlObj.Id)
                                    {
                                        try
                                        {
                                            using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.
                                               CreateKey(GetRegKey(applicationType, progID) + "\\" + "Controls"))
                                            {
                                                if (key.CurrentKey != null)
                                                {
                                                    key.CurrentKey.DeleteSubKey(control._ControlTag, false);
                                                }
                                            }
                                        }
                                        catch
                                        { }
                                        BeforeCmdBar = controlObj.Parent;
                                        BeforeCtrlIndex = controlObj.Index;
                                        controlObj.Delete(false);
                                        controlObj = null;
                                    }
                                    else
                                        if (applicationType == OBDELIXOfficeHostApp.ohaPublisher)
                                        {
                                            // Reached only when the Ids match and applicationType
                                            // is ohaPublisher. InPublisherPresent equal to 0
                                            // deletes the control so it is added again below.
                                            try
                                            {
                                                using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.
                                                    CreateKey(GetRegKey(applicationType, progID) + "\\" + "Controls" + "\\" + control._ControlTag))
                                                {
                                                    if ((key.CurrentKey != null) && ((int)key.CurrentKey.GetValue("InPublisherPresent", 1) == 0))
                                                    {
                                                        controlObj.Delete(false);
                                                        controlObj = null;
                                                    }
                                                }
                                            }
                                            catch
                                            { }
                                        }
                                }
                                if (controlObj == null)
                                {
                                    // As in the plain branch, true means an existing registry
                                    // record blocks the add, and it stays false when checkRegistry
                                    // is false.
                                    bool createButton = false;
                                    if (checkRegistry)
                                    {
                                        try
                                        {
                                            using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.
                                                CreateKey(GetRegKey(applicationType, progID) + "\\" + "Controls"))
                                            {
                                                if (key.CurrentKey != null)
                                                {
                                                    using (OBDELIXRegistry key2 = 
                                                        OBDELIXRegistry.OpenSubKey(key, control._ControlTag, false))
                                                    {
                                                        if (key2.CurrentKey != null)
                                                        {
                                                            createButton = true;
                                                            if (applicationType == OBDELIXOfficeHostApp.ohaPublisher &&
                                                                ((int)key2.CurrentKey.GetValue("InPublisherPresent", 1) == 1))
                                                            {
                                                                createButton = false;
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                        catch
                                        { }
                                    }
                                    if (!createButton)
                                    {
                                        if (!((BeforeCmdBar == null) || (BeforeCtrlIndex == 0)))
                                        {
                                            try
                                            {
                                                if (BeforeCmdBar.Controls != null)
                                                {
                                                    // An Id above 1 is passed as the Id with no type,
                                                    // otherwise the type is passed with no Id. For
                                                    // example, Id 3 gives Add(Missing, 3, ...), while Id
                                                    // 1 on a button gives Add(msoControlButton, Missing,
                                                    // ...).
                                                    controlObj = BeforeCmdBar.Controls.Add(
                                                        control._Id > 1 ? Type.Missing : control._ControlType,
                                                        control._Id > 1 ? (object)control._Id : Type.Missing, control._Parameter,
                                                        BeforeCtrlIndex == 0 ? Type.Missing : (object)BeforeCtrlIndex,
                                                        control.Temporary) as ICommandBarControl;
                                                }
                                            }
                                            catch
                                            { }
                                        }
                                        else
                                        {
                                            int controlPos = 0;
                                            if (commandBarPopup != null)
                                            {
                                                try
                                                {
                                                    ICommandBarPopup cbp = commandBarPopup.ControlObj as ICommandBarPopup;
                                                    if (cbp.Controls != null)
                                                    {
                                                        // The position is computed against the parent
                                                        // popup's own bar, so BeforeID and AfterID are
                                                        // looked up among the submenu's controls.
                                                        controlPos = GetControlPosition(cbp.CommandBar, control);
                                                        controlObj = cbp.Controls.Add(
                                                            control._Id > 1 ? Type.Missing : control._ControlType,
                                                            control._Id > 1 ? (object)control._Id : Type.Missing, control._Parameter, controlPos == 0 ? Type.Missing : (object)controlPos,
                                                            control.Temporary) as ICommandBarControl;
                                                    }
                                                }
                                                catch
                                                { }
                                            }
                                            else
                                            {
                                                try
                                                {
                                                    if (cmdBar.Controls != null)
                                                    {
                                                        controlPos = GetControlPosition(cmdBar, control);
                                                        controlObj = cmdBar.Controls.
                                                            Add(control._Id > 1 ? Type.Missing : control._ControlType,
                                                                control._Id > 1 ? (object)control._Id : Type.Missing,
                                                                control._Parameter, controlPos == 0 ? Type.Missing : (object)controlPos,
                                                                control.Temporary) as ICommandBarControl;
                                                    }
                                                }
                                                catch
                                                { }
                                            }
                                        }
                                    }
                                }
                                // The Id alone decides what the host creates, so the result can be
                                // a control of another kind.
                                if (controlObj != null)
                                {
                                    // A result that is not a button is deleted again before the
                                    // exception is thrown, so no foreign control is left on the
                                    // bar, and DoError reports it.
                                    if (!(controlObj is ICommandBarButton))
                                    {
                                        controlObj.Delete(false);
                                        throw new Exception("The control with Id=" +
                                        control._Id.ToString() + " is not a CommandBarButton object. Use the OBDELIXCommandBarControl component to add this control to a command bar.");
                                    }
                                    control.AddinModule = this;
                                    control.ControlObj = controlObj;
                                    control.SetProperties(GetRegKey(applicationType, progID), forceUpdate);
                                }
                            }
                            finally
                            {
                                controlObj = null;
                            }
                        }
                        #endregion OBDELIXCommandBarButton
                        break;
                    #endregion msoControlButton
                    #region msoControlEdit, msoControlDropdown, msoControlComboBox
                    // Edit, dropdown and combo box share one path, which is the button flow ending
                    // with a combo box check.
                    case MsoControlType.msoControlEdit:
                    case MsoControlType.msoControlDropdown:
                    case MsoControlType.msoControlComboBox:
                        #region OBDELIXCommandBarComboBox
                        {
                            ICommandBarControl controlObj = null;
                            try
                            {
                                int BeforeCtrlIndex = 0;
                                ICommandBar BeforeCmdBar = null;
                                // The lookup matches on this control's own type, so an edit
                                // wrapper does not pick up a combo box that has the same tag.
                                controlObj = FindControlObj(cmdBar, control._ControlType, control._ControlTag) as ICommandBarControl;
                                if (controlObj == null)
                                {
                                    controlObj = FindControlObj(control._ControlType, control._ControlTag) as ICommandBarControl;
                                }
                                if (controlObj != null)
                                {
                                    // The Id changed: drop the record, save the position and
                                    // delete the old control so a fresh one can be added at the
                                    // same index.
                                    if (control._Id != controlObj.Id)
                                    {
                                        try
                                        {
                                            using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.
                                                CreateKey(GetRegKey(applicationType, progID) + "\\" + "Controls"))
                                            {
                                                if (key.CurrentKey != null)
                                                {
                                                    key.CurrentKey.DeleteSubKey(control._ControlTag, false);
                                                }
                                            }
                                        }
                                        catch
                                        { }
                                        BeforeCmdBar = controlObj.Parent;
                                        BeforeCtrlIndex = controlObj.Index;
                                        controlObj.Delete(false);
                                        controlObj = null;
                                    }
                                    else
                                        if (applicationType == OBDELIXOfficeHostApp.ohaPublisher)
                                        {
                                            // Publisher only: a record with InPublisherPresent
                                            // equal to 0 deletes the matching control so it is
                                            // re-created below.
                                            try
                                            {
                                                using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.
                                                    CreateKey(GetRegKey(applicationType, progID) + "\\" + "Controls" + "\\" + control._ControlTag))
                                                {
                                                    if ((key.CurrentKey != null) && ((int)key.CurrentKey.GetValue("InPublisherPresent", 1) == 0))
                                                    {
                                                        controlObj.Delete(false);
                                                        controlObj = null;
                                                    }
                                                }
                                            }
                                            catch
                                            { }
                                        }
                                }
                                if (controlObj == null)
                                {
                                    // true means an existing registry record blocks the add. A
                                    // missing record, or checkRegistry being false, lets the add
                                    // run.
                                    bool createButton = false;
                                    if (checkRegistry)
                                    {
                                        try
                                        {
                                            using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.
                                                CreateKey(GetRegKey(applicationType, progID) + "\\" + "Controls"))
                                            {
                                                if (key.CurrentKey != null)
                                                {
                                                    using (OBDELIXRegistry key2 = 
                                                        OBDELIXRegistry.OpenSubKey(key, control._ControlTag, false))
                                                    {
                                                        if (key2.CurrentKey != null)
                                                        {
                                                            createButton = true;
                                                            if (applicationType == OBDELIXOfficeHostApp.ohaPublisher &&
                                                                ((int)key2.CurrentKey.GetValue("InPublisherPresent", 1) == 1))
                                                            {
                                                                createButton = false;
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                        catch
                                        { }
                                    }
                                    if (!createButton)
                                    {
                                        if (!((BeforeCmdBar == null) || (BeforeCtrlIndex == 0)))
                                        {
                                            try
                                            {
                                                if (BeforeCmdBar.Controls != null)
                                                {
                                                    // Same argument choice as for buttons: an Id above 1
                                                    // goes in the Id argument, otherwise the control
                                                    // type goes in the type argument.
                                                    controlObj = BeforeCmdBar.Controls.Add(
                                                        control._Id > 1 ? Type.Missing : control._ControlType,
                                                        control._Id > 1 ? (object)control._Id : Type.Missing, control._Parameter,
                                                        BeforeCtrlIndex == 0 ? Type.Missing : (object)BeforeCtrlIndex,
                                                        control.Temporary) as ICommandBarControl;
                                                }
                                            }
                                            catch
                                            { }
                                        }
                                        else
                                        {
                                            int controlPos = 0;
                                            if (commandBarPopup != null)
                                            {
                                                try
                                                {
                                                    ICommandBarPopup cbp = commandBarPopup.ControlObj as ICommandBarPopup;
                                                    if (cbp.Controls != null)
                                                    {
                                                        controlPos = GetControlPosition(cbp.CommandBar, control);
                                                        controlObj = cbp.Controls.Add(
                                                            control._Id > 1 ? Type.Missing : control._ControlType,
                                                            control._Id > 1 ? (object)control._Id : Type.Missing, control._Parameter, controlPos == 0 ? Type.Missing : (object)controlPos,
                                                            control.Temporary) as ICommandBarControl;
                                                    }
                                                }
                                                catch
                                                { }
                                            }
                                            else
                                            {
                                                try
                                                {
                                                    if (cmdBar.Controls != null)
                                                    {
                                                        controlPos = GetControlPosition(cmdBar, control);
                                                        controlObj = cmdBar.Controls.
                                                            Add(control._Id > 1 ? Type.Missing : control._ControlType,
                                                                control._Id > 1 ? (object)control._Id : Type.Missing,
                                                                control._Parameter, controlPos == 0 ? Type.Missing : (object)controlPos,
                                                                control.Temporary) as ICommandBarControl;
                                                    }
                                                }
                                                catch
                                                { }
                                            }
                                        }
                                    }
                                }
                                if (controlObj != null)
                                {
                                    // Each of the three types must come back as an
                                    // ICommandBarComboBox. Anything else is deleted and reported
                                    // through DoError.
                                    if (!(controlObj is ICommandBarComboBox))
                                    {
                                        controlObj.Delete(false);
                                        throw new Exception("The control with Id=" +
                                            control._Id.ToString() + " is not a CommandBarComboBox object. Use the OBDELIXCommandBarControl component to add this control to a command bar.");
                                    }
                                    control.AddinModule = this;
                                    control.ControlObj = controlObj;
                                    control.SetProperties(GetRegKey(applicationType, progID), forceUpdate);
                                }
                            }
                            finally
                            {
                                controlObj = null;
                            }
                        }
                        #endregion OBDELIXCommandBarComboBox
                        break;
                    #endregion msoControlEdit, msoControlDropdown, msoControlComboBox
                    #region msoControlPopup
                    // Popups are found, cleaned up, added and bound, and then their children are
                    // added by calling InternalAddControl again.
                    case MsoControlType.msoControlPopup:
                        {
                            ICommandBarPopup popupObj = null;
                            try
                            {
                                OBDELIXCommandBarPopup popup = control as OBDELIXCommandBarPopup;
                                // A popup with an Id other than 1 is looked up by Id and gets the
                                // stale-Id cleanup right away. A popup with Id 1 is looked up by
                                // tag in the else branch.
                                if (popup._Id != 1)
                                {
                                    // Both searches use the popup's Id rather than its tag, first
                                    // in this bar and then in all bars.
                                    popupObj = FindControlObj(cmdBar, MsoControlType.msoControlPopup, popup._Id) as ICommandBarPopup;
                                    if (popupObj == null)
                                    {
                                        popupObj = FindControlObj(MsoControlType.msoControlPopup, popup._Id) as ICommandBarPopup;
                                    }
                                    // This step compares the Id stored in the tag's record with
                                    // the current Id. On a mismatch, the record is deleted, the
                                    // previous popup ("before") is located, and the old host
                                    // control and record of each child wrapper are removed.
                                    try
                                    {
                                        ICommandBarPopup before = null;
                                        ICommandBarControl ctrl = null;
                                        using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.
                                                    OpenKey(GetRegKey(applicationType, progID) + "\\" + "Controls", true))
                                        {
                                            if (key.CurrentKey != null)
                                            {
                                                using (OBDELIXRegistry key2 = 
                                                    OBDELIXRegistry.OpenSubKey(key, popup._ControlTag, false))
                                                {
                                                    if (key2.CurrentKey != null)
                                                    {
                                                        // A missing Id value defaults to the current Id,
                                                        // which counts as a match and skips the cleanup. For
                                                        // example, stored 5 against current 7 triggers it,
                                                        // and no stored value never does.
                                                        int _Id = (int)key2.CurrentKey.GetValue("Id", popup._Id);
                                                        // key2 is closed before the parent key deletes the
                                                        // same subkey below.
                                                        key2.CurrentKey.Close();
                                                        if (_Id != popup._Id)
                                                        {
                                                            key.CurrentKey.DeleteSubKey(popup._ControlTag, false);
                                                            // The old popup is searched for under the parent
                                                            // popup's submenu when there is one, otherwise on
                                                            // this bar. A stored Id of 1 is searched for by tag,
                                                            // any other stored Id by that Id.
                                                            if (commandBarPopup != null)
                                                            {
                                                                if (_Id == 1)
                                                                {
                                                                    before = FindControlObj((commandBarPopup.ControlObj as ICommandBarPopup).CommandBar,
                                                                        popup._ControlType, popup._ControlTag) as ICommandBarPopup;
                                                                }
                                                                else
                                                                {
                                                                    before = FindControlObj((commandBarPopup.ControlObj as ICommandBarPopup).CommandBar,
                                                                        popup._ControlType, _Id) as ICommandBarPopup;
                                                                }
                                                            }
                                                            else
                                                            {
                                                                if (_Id == 1)
                                                                {
                                                                    before = FindControlObj(cmdBar, popup._ControlType, popup._ControlTag) as ICommandBarPopup;
                                                                }
                                                                else
                                                                {
                                                                    before = FindControlObj(cmdBar, popup._ControlType, _Id) as ICommandBarPopup;
                                                                }
                                                            }
                                                            // If the old popup is not on the expected bar, the
                                                            // same search runs across all bars.
                                                            if (before == null)
                                                            {
                                                                if (_Id == 1)
                                                                {
                                                                    before = FindControlObj(popup._ControlType, popup._ControlTag) as ICommandBarPopup;
                                                                }
                                                                else
                                                                {
                                                                    before = FindControlObj(popup._ControlType, _Id) as ICommandBarPopup;
                                                                }
                                                            }
                                                            // Child popups with an Id above 1 are found by Id,
                                                            // and all other children by tag. Each is searched
                                                            // first in the old popup's submenu and then
                                                            // anywhere.
                                                            foreach (OBDELIXCommandBarControl subCtrl in popup.Controls)
                                                            {
                                                                ctrl = null;
                                                                if ((subCtrl is OBDELIXCommandBarPopup) && (subCtrl._Id > 1))
                                                                {
                                                                    if (before != null)
                                                                    {
                                                                        ctrl = FindControlObj(before.CommandBar, subCtrl._ControlType, subCtrl._Id) as ICommandBarControl;
                                                                    }
                                                                    if (ctrl == null)
                                                                    {
                                                                        ctrl = FindControlObj(subCtrl._ControlType, subCtrl._Id) as ICommandBarControl;
                                                                    }
                                                                }
                                                                else
                                                                {
                                                                    if (before != null)
                                                                    {
                                                                        ctrl = FindControlObj(before.CommandBar, subCtrl._ControlType, subCtrl._ControlTag) as ICommandBarControl;
                                                                    }
                                                                    if (ctrl == null)
                                                                    {
                                                                        ctrl = FindControlObj(subCtrl._ControlType, subCtrl._ControlTag) as ICommandBarControl;
                                                                    }
                                                                }
                                                                // Child popups are handled by ClearPopup at every
                                                                // depth. Other children lose both their registry
                                                                // record and their host control.
                                                                if (subCtrl is OBDELIXCommandBarPopup)
                                                                {
                                                                    ClearPopup(key.CurrentKey, subCtrl as OBDELIXCommandBarPopup, ctrl as ICommandBarPopup);
                                                                }
                                                                else
                                                                {
                                                                    key.CurrentKey.DeleteSubKey(subCtrl._ControlTag, false);
                                                                    if (ctrl != null)
                                                                    {
                                                                        ctrl.Delete(false);
                                                                    }
                                                                }
                                                            }
                                                            // The old popup itself is removed only when its host
                                                            // Id is 1, and DeletePopup does that.
                                                            if (before != null && before.Id == 1)
                                                            {
                                                                DeletePopup(before);
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                    catch
                                    { }
                                }
                                else
                                {
                                    // For Id 1 the search is by tag across all bars, without first
                                    // trying this bar.
                                    popupObj = FindControlObj(MsoControlType.msoControlPopup, popup._ControlTag) as ICommandBarPopup;
                                    if ((popupObj != null) && (applicationType == OBDELIXOfficeHostApp.ohaPublisher))
                                    {
                                        try
                                        {
                                            using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.
                                                CreateKey(GetRegKey(applicationType, progID) + "\\" + "Controls" + "\\" + control._ControlTag))
                                            {
                                                // Under ohaPublisher, InPublisherPresent equal to 0
                                                // empties the popup's children through
                                                // DeletePopupInPublisher and then deletes the popup,
                                                // so a fresh one is added below.
                                                if ((key.CurrentKey != null) && ((int)key.CurrentKey.GetValue("InPublisherPresent", 1) == 0))
                                                {
                                                    DeletePopupInPublisher(popup, popupObj);
                                                    popupObj.Delete(false);
                                                    popupObj = null;
                                                }
                                            }
                                        }
                                        catch
                                        { }
                                    }
                                }
                                if (popupObj == null)
                                {
                                    // As with buttons, true means "do not add", and it stays false
                                    // when checkRegistry is false.
                                    bool createPopup = false;
                                    if (checkRegistry)
                                    {
                                        try
                                        {
                                            using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.
                                                CreateKey(GetRegKey(applicationType, progID) + "\\" + "Controls"))
                                            {
                                                if (key.CurrentKey != null)
                                                {
                                                    using (OBDELIXRegistry key2 = 
                                                        OBDELIXRegistry.OpenSubKey(key, control._ControlTag, false))
                                                    {
                                                        if (key2.CurrentKey != null)
                                                        {
                                                            // Here a missing Id reads as -1, so a record blocks
                                                            // the add only when its stored Id equals the current
                                                            // one. For example, stored 4 against current 6
                                                            // leaves createPopup false, and a new popup is
                                                            // added.
                                                            int _Id = (int)key2.CurrentKey.GetValue("Id", -1);
                                                            if (_Id == popup._Id)
                                                            {
                                                                createPopup = true;
                                                                if (applicationType == OBDELIXOfficeHostApp.ohaPublisher &&
                                                                ((int)key2.CurrentKey.GetValue("InPublisherPresent", 1) == 1))
                                                                {
                                                                    createPopup = false;
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                        catch
                                        { }
                                    }
                                    if (!createPopup)
                                    {
                                        int controlPos = 0;
                                        if (commandBarPopup != null)
                                        {
                                            try
                                            {
                                                ICommandBarPopup cbp = commandBarPopup.ControlObj as ICommandBarPopup;
                                                if (cbp.Controls != null)
                                                {
                                                    controlPos = GetControlPosition(cbp.CommandBar, popup);
                                                    // Popups are added by type with no Id in both Add
                                                    // calls. The saved-position path used by the other
                                                    // control kinds does not exist here.
                                                    popupObj = cbp.Controls.Add(MsoControlType.msoControlPopup, Type.Missing,
                                                    popup._Parameter, controlPos == 0 ? Type.Missing : (object)controlPos, popup.Temporary) as ICommandBarPopup;
                                                }
                                            }
                                            catch
                                            { }
                                        }
                                        else
                                        {
                                            try
                                            {
                                                if (cmdBar.Controls != null)
                                                {
                                                    controlPos = GetControlPosition(cmdBar, popup);
                                                    popupObj = cmdBar.Controls.Add(MsoControlType.msoControlPopup, Type.Missing,
                                                       popup._Parameter, controlPos == 0 ? Type.Missing : (object)controlPos, popup.Temporary) as ICommandBarPopup;
                                                }
                                            }
                                            catch
                                            { }
                                        }
                                    }
                                }
                                // The wrapper is bound first, then the stale-Id cleanup runs
                                // again. For popups with Id 1 this is the only time it runs,
                                // because their lookup branch above skipped it. Unlike the first
                                // pass, this one always searches by the stored Id and never calls
                                // DeletePopup.
                                if (popupObj != null)
                                {
                                    popup.AddinModule = this;
                                    popup.ControlObj = popupObj;
                                    try
                                    {
                                        ICommandBarPopup before = null;
                                        ICommandBarControl ctrl = null;
                                        using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.
                                                    OpenKey(GetRegKey(applicationType, progID) + "\\" + "Controls", true))
                                        {
                                            if (key.CurrentKey != null)
                                            {
                                                using (OBDELIXRegistry key2 = 
                                                    OBDELIXRegistry.OpenSubKey(key, popup._ControlTag, false))
                                                {
                                                    if (key2.CurrentKey != null)
                                                    {
                                                        // The same comparison as before, with a missing
                                                        // value counting as a match.
                                                        int _Id = (int)key2.CurrentKey.GetValue("Id", popup._Id);
                                                        key2.CurrentKey.Close();
                                                        if (_Id != popup._Id)
                                                        {
                                                            key.CurrentKey.DeleteSubKey(popup._ControlTag, false);
                                                            if (commandBarPopup != null)
                                                            {
                                                                before = FindControlObj((commandBarPopup.ControlObj as ICommandBarPopup).CommandBar,
                                                                    popup._ControlType, _Id) as ICommandBarPopup;
                                                            }
                                                            else
                                                            {
                                                                before = FindControlObj(cmdBar, popup._ControlType, _Id) as ICommandBarPopup;
                                                            }
                                                            if (before == null)
                                                            {
                                                                before = FindControlObj(popup._ControlType, _Id) as ICommandBarPopup;
                                                            }
                                                            // Each child's old host control is searched for in
                                                            // the old popup's submenu first and then across all
                                                            // bars.
                                                            foreach (OBDELIXCommandBarControl subCtrl in popup.Controls)
                                                            {
                                                                ctrl = null;
                                                                if ((subCtrl is OBDELIXCommandBarPopup) && (subCtrl._Id > 1))
                                                                {
                                                                    if (before != null)
                                                                    {
                                                                        ctrl = FindControlObj(before.CommandBar, subCtrl._ControlType, subCtrl._Id) as ICommandBarControl;
                                                                    }
                                                                    if (ctrl == null)
                                                                    {
                                                                        ctrl = FindControlObj(subCtrl._ControlType, subCtrl._Id) as ICommandBarControl;
                                                                    }
                                                                }
                                                                else
                                                                {
                                                                    if (before != null)
                                                                    {
                                                                        ctrl = FindControlObj(before.CommandBar, subCtrl._ControlType, subCtrl._ControlTag) as ICommandBarControl;
                                                                    }
                                                                    if (ctrl == null)
                                                                    {
                                                                        ctrl = FindControlObj(subCtrl._ControlType, subCtrl._ControlTag) as ICommandBarControl;
                                                                    }
                                                                }
                                                                if (subCtrl is OBDELIXCommandBarPopup)
                                                                {
                                                                    ClearPopup(key.CurrentKey, subCtrl as OBDELIXCommandBarPopup, ctrl as ICommandBarPopup);
                                                                }
                                                                else
                                                                {
                                                                    key.CurrentKey.DeleteSubKey(subCtrl._ControlTag, false);
                                                                    if (ctrl != null)
                                                                    {
                                                                        ctrl.Delete(false);
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                    catch
                                    { }
                                    // SetProperties runs after the cleanup. Then each child is
                                    // added with this popup as its parent and the same bar, so
                                    // nested popups are processed to any depth.
                                    popup.SetProperties(GetRegKey(applicationType, progID), forceUpdate);
                                    for (int i = 0; i < popup.Controls.Count; i++)
                                    {
                                        InternalAddControl(popup.Controls[i], commandBar, popup, checkRegistry, forceUpdate);
                                    }
                                }
                            }
                            finally
                            {
                                popupObj = null;
                            }
                        }
                        break;
                    #endregion msoControlPopup
                    default:
                        // Only the kinds handled above can be created. Any other type ends up in
                        // DoError.
                        throw new Exception(string.Format("Can't create a control. The {0} type control does not supported.", control._ControlType.ToString()));
                }
                cmdBar = null;
            }
            catch (Exception ex)
            {
                // Every exception from the try block above, including the ones thrown
                // deliberately, goes to DoError and does not reach the caller.
                DoError(this, ex);
            }
        }

        /// <summary>
        /// Returns the 1-based index to pass as Add's Before argument, or 0 for "no position".
        /// Before takes priority over BeforeID, which takes priority over AfterID, and only the
        /// first one set above 0 is used. For example, Before=0 and BeforeID=5 found at index 4
        /// gives 4, while AfterID=5 at index 4 gives 5.
        /// </summary>
        private int GetControlPosition(ICommandBar cmdBar, OBDELIXCommandBarControl control)
        {
            if (control.Before > 0)
            {
                return control.Before;
            }
            else
            {
                // When BeforeID is set but its control is not on the bar, the method returns 0
                // without trying AfterID.
                if (control.BeforeID > 0)
                {
                    // The last argument is false, so only controls directly on this bar are
                    // matched and submenus are not searched.
                    ICommandBarControl before = cmdBar.FindControl(Type.Missing, control.BeforeID,
                        Type.Missing, Type.Missing, false);
                    if (before != null)
                    {
                        return before.Index;
                    }
                }
                else
                {
                    if (control.AfterID > 0)
                    {
                        ICommandBarControl before = cmdBar.FindControl(Type.Missing, control.AfterID,
                            Type.Missing, Type.Missing, false);
                        if (before != null)
                        {
                            // Adding 1 puts the new control right after the found control's index.
                            return before.Index + 1;
                        }
                    }
                }
            }
            // Callers turn 0 into Type.Missing, so the host picks the position.
            return 0;
        }


        /// <summary>
        /// Recursively removes a popup wrapper's children, meaning both their registry records and
        /// their host controls, and then removes the popup's own record. The popup's own host
        /// object is deleted only when its Id is 1. When popupObj is null, the children are
        /// searched for across all bars.
        /// </summary>
        private void ClearPopup(Microsoft.Win32.RegistryKey key, OBDELIXCommandBarPopup popup, ICommandBarPopup popupObj)
        {
            ICommandBarControl ctrl = null;
            foreach (OBDELIXCommandBarControl subCtrl in popup.Controls)
            {
                ctrl = null;
                // Child popups with an Id above 1 are found by Id, and all other children by tag.
                // The search runs inside this popup's submenu first and then across all bars.
                if ((subCtrl is OBDELIXCommandBarPopup) && (subCtrl._Id > 1))
                {
                    if (popupObj != null)
                    {
                        ctrl = FindControlObj(popupObj.CommandBar, subCtrl._ControlType, subCtrl._Id) as ICommandBarControl;
                    }
                    if (ctrl == null)
                    {
                        ctrl = FindControlObj(subCtrl._ControlType, subCtrl._Id) as ICommandBarControl;
                    }
                }
                else
                {
                    if (popupObj != null)
                    {
                        ctrl = FindControlObj(popupObj.CommandBar, subCtrl._ControlType, subCtrl._ControlTag) as ICommandBarControl;
                    }
                    if (ctrl == null)
                    {
                        ctrl = FindControlObj(subCtrl._ControlType, subCtrl._ControlTag) as ICommandBarControl;
                    }
                }
                // Nested popups recurse with whatever host popup was found, which may be null.
                if (subCtrl is OBDELIXCommandBarPopup)
                {
                    ClearPopup(key, subCtrl as OBDELIXCommandBarPopup, ctrl as ICommandBarPopup);
                }
                else
                {
                    key.DeleteSubKey(subCtrl._ControlTag, false);
                    if (ctrl != null)
                    {
                        ctrl.Delete(false);
                    }
                }
            }
            // The popup's own record is removed after all of its children's records have been
            // removed.
            key.DeleteSubKey(popup._ControlTag, false);
            // Host popups with other Ids are left on their bars; only their contents and records
            // are cleared.
            if ((popupObj != null) && (popupObj.Id == 1))
            {
                popupObj.Delete(false);
            }
        }

        /// <summary>
        /// Deletes the host controls of a popup wrapper's children at every depth without touching
        /// the registry. Child popups are emptied by the recursion but are not deleted themselves.
        /// At the top level, the caller deletes the popup after this returns.
        /// </summary>
        private void DeletePopupInPublisher(OBDELIXCommandBarPopup popup, ICommandBarPopup popupObj)
        {
            ICommandBarControl ctrl = null;
            foreach (OBDELIXCommandBarControl subCtrl in popup.Controls)
            {
                ctrl = null;
                // The lookup follows the same rule as in ClearPopup: by Id for child popups with
                // an Id above 1, by tag for everything else.
                if ((subCtrl is OBDELIXCommandBarPopup) && (subCtrl._Id > 1))
                {
                    if (popupObj != null)
                    {
                        ctrl = FindControlObj(popupObj.CommandBar, subCtrl._ControlType, subCtrl._Id) as ICommandBarControl;
                    }
                    if (ctrl == null)
                    {
                        ctrl = FindControlObj(subCtrl._ControlType, subCtrl._Id) as ICommandBarControl;
                    }
                }
                else
                {
                    if (popupObj != null)
                    {
                        ctrl = FindControlObj(popupObj.CommandBar, subCtrl._ControlType, subCtrl._ControlTag) as ICommandBarControl;
                    }
                    if (ctrl == null)
                    {
                        ctrl = FindControlObj(subCtrl._ControlType, subCtrl._ControlTag) as ICommandBarControl;
                    }
                }
                if (subCtrl is OBDELIXCommandBarPopup)
                {
                    DeletePopupInPublisher(subCtrl as OBDELIXCommandBarPopup, ctrl as ICommandBarPopup);
                }
                else
                {
                    if (ctrl != null)
                    {
                        ctrl.Delete(false);
                    }
                }
            }
        }

        /// <summary>
        /// Binds an OBDELIXBuiltInControl wrapper to a control that already exists in the host,
        /// found by Id. Nothing is added to any bar. Wrappers with Id 1 are skipped, and every
        /// failure is swallowed.
        /// </summary>
        private void InternalAddBuiltInControl(OBDELIXBuiltInControl control)
        {
            try
            {
                // The application's command bars are fetched on first use and kept for later
                // calls.
                if (CommandBarsObj == null)
                {
                    CommandBarsObj = GetAppCommandBars();
                }
                if (CommandBarsObj != null && control.Id != 1)
                {
                    control.AddinModule = this;
                    // A wrapper tied to a specific bar is searched for only in that bar, and only
                    // once the bar is connected. The last argument is true, so submenus are
                    // searched too. Without a bar, the search runs through icmdBars.
                    if (control.CommandBar != null)
                    {
                        if (control.CommandBar.IsConnected)
                        {
                            control.ControlObj = (control.CommandBar.CommandBarObj as ICommandBar).FindControl(Type.Missing, control.Id, Type.Missing, Type.Missing, true);
                        }
                    }
                    else
                    {
                        control.ControlObj = icmdBars.FindControl(Type.Missing, control.Id, Type.Missing, Type.Missing);
                    }
                    // IsConnected is checked after ControlObj is assigned, so a control that was
                    // not found is left alone.
                    if (control.IsConnected)
                    {
                        control.UpdateOfficeTag();
                        ICommandBarControl ctrl = control.ControlObj as ICommandBarControl;
                        // With DisableStandardAction set, OnAction is pointed at this add-in's
                        // ProgID in the "!<...>" form. Otherwise any non-empty OnAction is
                        // cleared, and an empty or null one is not written.
                        if (control.DisableStandardAction)
                        {
                            ctrl.OnAction = "!<" + GetProgID() + ">";
                        }
                        else
                        {
                            if ((ctrl.OnAction != null) && (ctrl.OnAction != String.Empty))
                            {
                                ctrl.OnAction = "";
                            }
                        }
                    }
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Returns the major version number at the end of the CurVer default value. For example,
        /// "Excel.Application.12" gives 12. A missing key, a missing dot or text that does not
        /// parse all give 9.
        /// </summary>
        private int GetExcelVersion()
        {
            try
            {
                using (OBDELIXRegistry key = OBDELIXRegistry.ClassesRoot.OpenKey("Excel.Application\\CurVer", false))
                {
                    if (key.CurrentKey != null)
                    {
                        // An empty default value falls back to "Excel.Application.9", which gives
                        // 9.
                        string ver = key.CurrentKey.GetValue("", "Excel.Application.9").ToString();
                        int i = ver.LastIndexOf(".");
                        if (i >= 0)
                        {
                            // Removing everything up to and including the last dot leaves only the
                            // version digits. In "Excel.Application.12" the last dot is at index
                            // 17, so 18 characters are removed and "12" remains.
                            ver = ver.Remove(0, i + 1);
                            return Convert.ToInt32(ver);
                        }
                    }
                }
            }
            catch
            {
            }
            return 9;
        }

        /// <summary>
        /// Returns the position of the mode's named field among the enum's declared public static
        /// fields, as returned by reflection. For example, in an enum with members A, B and C, the
        /// value B gives 1. A value that has no name of its own makes GetField return null, and the
        /// result is then -1.
        /// </summary>
        internal int IndexOfStartUp(OBDELIXStartMode mode)
        {
            return Array.IndexOf(mode.GetType().GetFields(System.Reflection.BindingFlags.Public |
                System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.DeclaredOnly),
                mode.GetType().GetField(mode.ToString(), System.Reflection.BindingFlags.Public |
                System.Reflection.BindingFlags.Static |
                System.Reflection.BindingFlags.DeclaredOnly));
        }
    }
}
