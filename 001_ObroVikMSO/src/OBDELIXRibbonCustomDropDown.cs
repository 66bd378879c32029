/*
 * Defines a Ribbon custom drop-down component whose designer-visible properties hold no state of
 * their own; they read and write the matching members of the AsRibbon object, except
 * ShowItemCaption and Items. The Ribbon XML for the control is built from GetXmlType and
 * GetAttributes. When IdMso is set, GetAttributes writes fixed values for a built-in control.
 * Otherwise it writes callback names, so the host asks for labels, images, items and selection at
 * run time. When the user makes a selection, DoInternalAction records it and raises OnAction, with
 * a guard against re-entry. Failures from the handler go to the module's DoError.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;

namespace ObroVik.MSO
{
	[ToolboxItem(false)]
	[System.Runtime.InteropServices.ComVisible(false)]
	[DesignTimeVisible(false)]
	public class OBDELIXRibbonCustomDropDown : OBDELIXRibbonCustomControl
	{
		#region Development time only properties and methods
		[Description("Occurs when the user selects an item in the control.")]
		public event OBDELIXRibbonOnActionSelected_EventHandler OnAction;
		/// <summary>
		/// Created in InitializeComponent and disposed in Dispose. It is also returned by Items and
		/// GetItems, and derived drop-downs subscribe to its events, so it must never be left null.
		/// </summary>
		protected OBDELIXRibbonControlCollection items = null;

		/// <summary>
		/// Every property from here to KeyTip forwards to AsRibbon, so what the designer sets is
		/// what GetAttributes later reads through the IADXRibbonComponent reference.
		/// </summary>
		[Browsable(true), DefaultValue(OBDELIXRibbons.msrOutlookMailRead | OBDELIXRibbons.msrOutlookMailCompose | OBDELIXRibbons.msrExcelWorkbook | OBDELIXRibbons.msrWordDocument | OBDELIXRibbons.msrAccessDatabase | OBDELIXRibbons.msrPowerPointPresentation)]
		[Description("Ribbon types for which the Ribbon control will be shown.")]
		[Editor(typeof(OBDELIXRibbonsEditor), typeof(UITypeEditor))]
		[TypeConverter(typeof(OBDELIXRibbonsConvertor))]
		public OBDELIXRibbons Ribbons
		{
			get { return this.AsRibbon.Ribbons; }
			set { this.AsRibbon.Ribbons = value; }
		}
		[Browsable(true), DefaultValue(""), Description("A string value representing the control's Id.")]
		public string Id
		{
			get { return this.AsRibbon.Id; }
			set { this.AsRibbon.Id = value; }
		}
		[Browsable(true), DefaultValue(""), Description("A string value representing the Id of a built-in Ribbon control.")]
		public string IdMso
		{
			get { return this.AsRibbon.IdMso; }
			set { this.AsRibbon.IdMso = value; }
		}

		[Browsable(true), DefaultValue(-1), Description("Specifies the index of an image in an Imagelist that supplies images for the control.")]
		[RefreshProperties(RefreshProperties.All)]
        [Editor(typeof(OBDELIXImageIndexEditor), typeof(UITypeEditor))]
		[TypeConverter(typeof(AdvancedImageIndexConverter))]
        public int Image
		{
			get { return this.AsRibbon.Image; }
			set { this.AsRibbon.Image = value; }
		}
		[Description("Returns or sets the button image color to be transparent when the bitmap is drawn."), Browsable(true)]
		public Color ImageTransparentColor
		{
			get { return this.AsRibbon.ImageTransparentColor; }
			set { this.AsRibbon.ImageTransparentColor = value; }
		}
		[Browsable(true), DefaultValue(null), Description("The ImageList component providing images for the control.")]
		[RefreshProperties(RefreshProperties.All)]
		public System.Windows.Forms.ImageList ImageList
		{
			get { return this.AsRibbon.ImageList; }
			set { this.AsRibbon.ImageList = value; }
		}
        [Browsable(true), DefaultValue(""), Description("The Id of a built-in image.")]
        [RefreshProperties(RefreshProperties.All)]
		public string ImageMso
		{
			get { return this.AsRibbon.ImageMso; }
			set { this.AsRibbon.ImageMso = value; }
		}
		[Browsable(true), DefaultValue(""), Description("The control will be inserted after a built-in Ribbon control identified by the IdMso specified in this property.")]
		[RefreshProperties(RefreshProperties.All)]
		public string InsertAfterIdMso
		{
			get { return this.AsRibbon.InsertAfterIdMso; }
			set { this.AsRibbon.InsertAfterIdMso = value; }
		}
		[Browsable(true), DefaultValue(""), Description("The control will be inserted after a custom Ribbon control identified by the Id specified in this property.")]
		[RefreshProperties(RefreshProperties.All)]
		public string InsertAfterId
		{
			get { return this.AsRibbon.InsertAfterId; }
			set { this.AsRibbon.InsertAfterId = value; }
		}
		[Browsable(true), DefaultValue(""), Description("The control will be inserted before a built-in Ribbon control identified by the IdMso specified in this property.")]
		[RefreshProperties(RefreshProperties.All)]
		public string InsertBeforeIdMso
		{
			get { return this.AsRibbon.InsertBeforeIdMso; }
			set { this.AsRibbon.InsertBeforeIdMso = value; }
		}
		[Browsable(true), DefaultValue(""), Description("The control will be inserted before a custom Ribbon control identified by the Id specified in this property.")]
		[RefreshProperties(RefreshProperties.All)]
		public string InsertBeforeId
		{
			get { return this.AsRibbon.InsertBeforeId; }
			set { this.AsRibbon.InsertBeforeId = value; }
		}
		[Browsable(true), DefaultValue(""), Description("The caption string of the control.")]
		public string Caption
		{
			get { return this.AsRibbon.Caption; }
			set { this.AsRibbon.Caption = value; }
		}
		[Browsable(true), DefaultValue(true), Description("True if the caption is visible.")]
		public bool ShowCaption
		{
			get { return this.AsRibbon.ShowCaption; }
			set { this.AsRibbon.ShowCaption = value; }
		}
        /// <summary>
        /// This value is kept in a local field rather than on AsRibbon. GetAttributes writes it as
        /// showItemLabel, and only on the custom (non-IdMso) path.
        /// </summary>
        [Browsable(true), DefaultValue(true), Description("Indicates whether items should display labels.")]
        public bool ShowItemCaption
        {
            get { return this.showItemCaption; }
            set { this.showItemCaption = value; }
        }
		/// <summary>
		/// GetAttributes prefers the index over the ID. For example, if the index is 2 and the ID
		/// is "a", only getSelectedItemIndex is written. The ID callback is used only while the
		/// index stays at -1.
		/// </summary>
		[Browsable(true), DefaultValue(-1), Description("Returns or sets the index of the item that should be selected.")]
		[RefreshProperties(RefreshProperties.All)]
		public int SelectedItemIndex
		{
			get { return this.AsRibbon.SelectedItemIndex; }
			set { this.AsRibbon.SelectedItemIndex = value; }
		}
		[Browsable(true), DefaultValue(""), Description("Returns or sets the ID of the item that should be selected.")]
		[RefreshProperties(RefreshProperties.All)]
		public string SelectedItemId
		{
			get { return this.AsRibbon.SelectedItemId; }
			set { this.AsRibbon.SelectedItemId = value; }
		}
		[Browsable(true), DefaultValue(true), Description("True if the control is enabled.")]
		public bool Enabled
		{
			get { return this.AsRibbon.Enabled; }
			set { this.AsRibbon.Enabled = value; }
		}
		[Browsable(true), DefaultValue(true), Description("True if the control is visible.")]
		public bool Visible
		{
			get { return this.AsRibbon.Visible; }
			set { this.AsRibbon.Visible = value; }
		}
		[Browsable(true), DefaultValue(""), Description("The text string shown when the user moves the mouse pointer over the control.")]
		public string SuperTip
		{
			get { return this.AsRibbon.SuperTip; }
			set { this.AsRibbon.SuperTip = value; }
		}
		[Browsable(true), DefaultValue(""), Description("The text string shown when the user moves the mouse pointer over the control.")]
		public string ScreenTip
		{
			get { return this.AsRibbon.ScreenTip; }
			set { this.AsRibbon.ScreenTip = value; }
		}
		[Browsable(true), DefaultValue(""), Description("Returns or sets a string value indicating the key or key combination to be pressed on the keyboard in order to access the control.")]
		public string KeyTip
		{
			get { return this.AsRibbon.KeyTip; }
			set { this.AsRibbon.KeyTip = value; }
		}

		/// <summary>
		/// Read-only. DesignerSerializationVisibility.Content makes the designer serialize the
		/// items inside the collection instead of replacing the collection object.
		/// </summary>
		[Description("Items of the ribbon drop down."), Browsable(true), CLSCompliant(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[TypeConverter(typeof(OBDELIXRibbonItemCollectionConverter))]
        [Editor(typeof(OBDELIXRibbonItemCollectionEditor), typeof(UITypeEditor))]
		public OBDELIXRibbonControlCollection Items
		{
			get { return items; }
		}
		#endregion

		#region Runtime again
		/// <summary>
		/// Makes sure items is disposed only on the first Dispose(true) call.
		/// </summary>
		private bool disposed = false;
		private IContainer components = null;
		private bool showItemCaption = true;
		/// <summary>
		/// Set while OnAction is running, so an action raised from inside a handler does not call
		/// the handler again.
		/// </summary>
		private bool inUse = false;

		/// <summary>
		/// Adds the component to the container before initialising it, as designer-generated code
		/// expects.
		/// </summary>
		public OBDELIXRibbonCustomDropDown(System.ComponentModel.IContainer container)
		{
			container.Add(this);
			InitializeComponent();
		}

		public OBDELIXRibbonCustomDropDown()
		{
			InitializeComponent();
		}

		/// <summary>
		/// The base Dispose is called on every path, including when disposing is false or the
		/// object is already disposed.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if(disposing && !disposed)
			{
				disposed = true;
				this.items.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Both constructors call this. A derived class's constructor runs only after this one has
		/// finished, so items already exists when a subclass such as OBDELIXRibbonDropDown attaches
		/// handlers to it.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.items = new OBDELIXRibbonControlCollection(this, 1000);
		}

		protected override string GetXmlType()
		{
			return "customDropDown"; //Do not localize
		}

		/// <summary>
		/// The selected ID and index are stored in the inherited fields before the handler check.
		/// They are therefore updated even when no handler is attached or a handler is already
		/// running.
		/// </summary>
		protected override void DoInternalAction(OBDELIXRibbonOnActionEventArgs e)
		{
			this.selectedId = e.SelectedId;
            this.selectedIndex = e.SelectedIndex;
			if(this.OnAction != null && !inUse)
			{
                this.inUse = true;
                try
                {
                    this.OnAction(this, e.Control, e.SelectedId, e.SelectedIndex);
                }
                catch (Exception ex)
                {
                    // The exception is wrapped and reported through the module instead of being
                    // passed on to the caller that raised the action.
                    this.AsRibbon.OBDELIXModule.DoError(this, OBDELIXExternalException.Wrap(ex));
                }
                finally
                {
                    // Resetting the flag in finally means that a handler that throws does not
                    // block later actions.
                    this.inUse = false;
                }
			}
		}
		/// <summary>
		/// A SortedList keeps the attribute names in key order. Each key is written at most once,
		/// so a later assignment to the same key would replace the earlier one.
		/// </summary>
		protected override System.Collections.SortedList GetAttributes()
		{
			System.Collections.SortedList attrs = new System.Collections.SortedList();
			IADXRibbonComponent comp = this.AsRibbon;
			// Built-in path: the control refers to an existing Ribbon control by IdMso, and only
			// static values are written.
			if (this.IdMso != string.Empty)
			{
				attrs["idMso"] = comp.IdMso; //Do not localize
				// If the owning control is also built-in, only idMso is returned. The insert
				// position, imageMso and getVisible are all left out.
				if (this.AsRibbon.Collection.Owner.AsRibbon.IdMso != string.Empty) return attrs;

				// On this path showImage depends only on ImageMso, because an ImageList index is
				// not used for built-in controls.
				if (comp.ImageMso != string.Empty)
					attrs["showImage"] = "true"; //Do not localize
				else attrs["showImage"] = "false"; //Do not localize

                if (comp.KeyTip != string.Empty) attrs["keytip"] = comp.KeyTip;  //Do not localize
                if (comp.Caption != string.Empty) attrs["label"] = comp.Caption; //Do not localize
                if (comp.SuperTip != string.Empty) attrs["supertip"] = comp.SuperTip; //Do not localize
                if (comp.ScreenTip != string.Empty) attrs["screentip"] = comp.ScreenTip; //Do not localize
				attrs["showLabel"] = comp.ShowCaption ? "true" : "false"; //Do not localize
				attrs["enabled"] = comp.Enabled ? "true" : "false"; //Do not localize
			}
			else
			{
				// With a module namespace set, the ID is written as a qualified idQ with the
				// "default:" prefix. For example, Id "dd1" becomes "default:dd1". Without a
				// namespace it is written as a plain id.
				if (comp.OBDELIXModule.Namespace != string.Empty)
					attrs["idQ"] = "default:" + comp.Id; //Do not localize
				else attrs["id"] = comp.Id; //Do not localize
				
                // Image defaults to -1, so getImage is written only when an index of 0 or more has
                // been chosen.
                if (comp.Image >= 0) 
                    attrs["getImage"] = "getImage_Callback"; //Do not localize

				if (comp.ImageMso != string.Empty || comp.Image >= 0)
					attrs["showImage"] = "true"; //Do not localize
				else attrs["showImage"] = "false"; //Do not localize

				// These fixed names are handed to the host, which calls them back to fetch values
				// at run time rather than reading them from the XML.
				attrs["getKeytip"] = "getKeytip_Callback"; //Do not localize
				attrs["getLabel"] = "getLabel_Callback"; //Do not localize
				attrs["getSupertip"] = "getSuperTip_Callback"; //Do not localize
				attrs["getScreentip"] = "getScreenTip_Callback"; //Do not localize
				attrs["getShowLabel"] = "getShowLabel_Callback"; //Do not localize
				attrs["getEnabled"] = "getEnabled_Callback"; //Do not localize
				attrs["getItemCount"] = "getItemCount_Callback"; //Do not localize
				attrs["getItemID"] = "getItemID_Callback"; //Do not localize
				attrs["getItemImage"] = "getItemImage_Callback"; //Do not localize
				attrs["getItemLabel"] = "getItemLabel_Callback"; //Do not localize
				attrs["getItemScreentip"] = "getItemScreenTip_Callback"; //Do not localize
				attrs["getItemSupertip"] = "getItemSuperTip_Callback"; //Do not localize

                if (this.SelectedItemIndex > -1)
                    attrs["getSelectedItemIndex"] = "getSelectedItemIndex_Callback"; //Do not localize
                else if (this.SelectedItemId != string.Empty)
                    attrs["getSelectedItemID"] = "getSelectedItemId_Callback"; //Do not localize
                
                // Every selection goes through this callback, which in turn leads to
                // DoInternalAction.
                attrs["onAction"] = "onActionSelected_Callback"; //Do not localize
                attrs["showItemLabel"] = this.showItemCaption ? "true" : "false"; //Do not localize
			}
			// At most one position attribute is written, checked in this order: after Mso, after
			// Id, before Mso, before Id. For example, if both InsertAfterId and InsertBeforeIdMso
			// are set, only insertAfterQ is written.
			if (comp.InsertAfterIdMso != string.Empty)
				attrs["insertAfterMso"] = comp.InsertAfterIdMso; //Do not localize
			else if (comp.InsertAfterId != string.Empty)
				attrs["insertAfterQ"] = comp.InsertAfterId; //Do not localize
			else if (comp.InsertBeforeIdMso != string.Empty)
				attrs["insertBeforeMso"] = comp.InsertBeforeIdMso; //Do not localize
			else if (comp.InsertBeforeId != string.Empty)
				attrs["insertBeforeQ"] = comp.InsertBeforeId; //Do not localize

			// imageMso is written on both paths whenever it is set.
			if (comp.ImageMso != string.Empty)
				attrs["imageMso"] = comp.ImageMso; //Do not localize

			attrs["getVisible"] = "getVisible_Callback"; //Do not localize
			return attrs;
		}

		/// <summary>
		/// Uses the owner in the containing collection, so the control must belong to a collection
		/// that has an owner before this is called.
		/// </summary>
		protected override OBDELIXRibbonCustomControl GetRoot()
		{
			return this.AsRibbon.Collection.Owner.AsRibbon.Root;
		}

		/// <summary>
		/// This control has no child controls. Derived drop-downs override this to return their own
		/// collection.
		/// </summary>
		protected override OBDELIXRibbonControlCollection GetControls()
		{
			return null;
		}

		protected override OBDELIXRibbonControlCollection GetItems()
		{
			return this.items;
		}
		#endregion
	}
}
