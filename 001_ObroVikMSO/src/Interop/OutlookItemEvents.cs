// Outlook's item and Items events that OBDELIXOutlookItemEvents and OBDELIXOutlookItemsEvents
// implement, declared by the framework itself like the other host event interfaces. A host (or its
// stand-in) raises an event by calling the member on each advised sink.
using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Events of one Outlook item; for every member taking ref bool cancel, a sink sets it to true
    /// so the item's action (open, send, save, delete and so on) does not happen.
    /// </summary>
    [ComImport]
    [GuidAttribute("0006302B-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IItemEvents_10
    {
        void Open(ref bool cancel);
        void CustomAction(object action, object response, ref bool cancel);
        void CustomPropertyChange(string name);
        void Forward(object forward, ref bool cancel);
        void Close(ref bool cancel);
        void PropertyChange(string name);
        void Read();
        /// <summary>
        /// response is the new reply item that Outlook created, passed before it is shown.
        /// </summary>
        void Reply(object response, ref bool cancel);
        void ReplyAll(object response, ref bool cancel);
        void Send(ref bool cancel);
        void Write(ref bool cancel);
        void BeforeCheckNames(ref bool cancel);
        void AttachmentAdd(object attachment);
        void AttachmentRead(object attachment);
        void BeforeAttachmentSave(object attachment, ref bool cancel);
        void BeforeDelete(object item, ref bool cancel);
        void AttachmentRemove(object attachment);
        void BeforeAttachmentAdd(object attachment, ref bool cancel);
        void BeforeAttachmentPreview(object attachment, ref bool cancel);
        void BeforeAttachmentRead(object attachment, ref bool cancel);
        void BeforeAttachmentWriteToTempFile(object attachment, ref bool cancel);
        /// <summary>
        /// Unload has no cancel flag: the item object is being released and cannot be kept.
        /// </summary>
        void Unload();
        void BeforeAutoSave(ref bool cancel);
    }

    /// <summary>
    /// Events of an Items collection such as a folder's contents; ItemAdd and ItemChange pass the
    /// affected item.
    /// </summary>
    [ComImport]
    [GuidAttribute("00063077-0000-0000-C000-000000000046")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    [ComVisible(false)]
    public interface IItemsEvents
    {
        void ItemAdd(object item);
        void ItemChange(object item);
        /// <summary>
        /// Carries no argument, so the removed item cannot be identified from this call.
        /// </summary>
        void ItemRemove();
    }
}
