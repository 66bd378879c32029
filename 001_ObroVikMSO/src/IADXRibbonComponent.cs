/*
 * Declares what a ribbon component exposes to the module. This covers its ids and the ids it is
 * placed after or before, caption, tips, state and image properties, and its place in the control
 * tree (Root, Collection, Controls, Items). It also covers the markup type and attribute lists in
 * plain and wrapped form, and the DoAction and DoCreateMenu entry points for ribbon callbacks.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// The contract every ribbon component keeps (OBDELIXRibbonCustomControl implements it
    /// explicitly). The module builds the customUI markup and routes the ribbon callbacks through
    /// it.
    /// </summary>
    [ComVisible(false)]
    public interface IADXRibbonComponent
    {
        OBDELIXRibbons Ribbons { get; set; }
        string Id { get; set; }
        string IdMso { get; set; }
        string InsertAfterIdMso { get; set; }
        string InsertAfterId { get; set; }
        string InsertBeforeIdMso { get; set; }
        string InsertBeforeId { get; set; }
        string Caption { get; set; }
        bool Visible { get; set; }
        bool Enabled { get; set; }
        bool ShowCaption { get; set; }
        string KeyTip { get; set; }
        string SuperTip { get; set; }
        string ScreenTip { get; set; }
        OBDELIXRibbonCustomControl Root { get; }
        string XmlType { get; }
        OBDELIXRibbonControlCollection Collection { get; }
        System.Collections.SortedList Attributes { get; }
        OBDELIXRibbonControlCollection Controls { get; }
        OBDELIXRibbonControlCollection Items { get; }
        void DoAction(OBDELIXRibbonOnActionEventArgs e);
        void DoCreateMenu(OBDELIXRibbonOnCreateMenuEventArgs e);
        /// <summary>
        /// Image is an index. AdvancedImageIndexConverter reads it against ImageList, falling back
        /// to the module's Images when that is null, and shows a negative value as (none).
        /// </summary>
        int Image { get; set; }
        Color ImageTransparentColor { get; set; }
        System.Windows.Forms.ImageList ImageList { get; set; }
        string ImageMso { get; set; }
        string Description { get; set; }
        OBDELIXRibbonXControlSize Size { get; set; }
        bool Pressed { get; set; }
        string Text { get; set; }
        string Title { get; set; }
        OBDELIXAddinModule OBDELIXModule { get; set; }
        int SelectedItemIndex { get; set; }
        string SelectedItemId { get; set; }
        int ItemHeight { get; set; }
        int ItemWidth { get; set; }
        string Context { get; set; }
        string WrappedXmlType { get; }
        System.Collections.SortedList WrappedAttributes { get; }
        bool IsValid { get; }
        int ControlsRestricted { get; }
        int Tag { get; set; }
        /// <summary>
        /// Collection has no setter in this interface, so through it a caller changes the owning
        /// collection only with SetCollection.
        /// </summary>
        void SetCollection(OBDELIXRibbonControlCollection collection);
        bool IsControlAllowed(IADXRibbonComponent control);
    }
}
