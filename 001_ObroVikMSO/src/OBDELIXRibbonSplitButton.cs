/*
 * Models a ribbon split button: a main button plus a single menu child, written as a splitButton
 * element. The base class gets two attribute sets from it. GetAttributes and GetXmlType describe
 * the outer element, while GetWrappedAttributes and GetWrappedXmlType describe the inner button or
 * toggle button. Most properties forward to the AsRibbon object, and only the toggle flag, the
 * re-entry flag and the child collection are kept here. Clicks reach DoInternalAction, which
 * raises OnClick and sends any handler exception to the module's DoError. Validate and GetTitle
 * both depend on the menu child held in Controls.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Resources;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// Kept out of the toolbox, the design surface and COM, so the split button is reached as a
    /// child in an owner's collection, which GetRoot and GetAttributes dereference.
    /// </summary>
    [ToolboxItem(false)]
    [ComVisible(false),DesignTimeVisible(false)]
	public class OBDELIXRibbonSplitButton : OBDELIXRibbonCustomControl
	{
        #region OBDELIXRibbonSplitButton Events
		/// <summary>
		/// Occurs when the user clicks the control.
		/// </summary>
		[Description("Occurs when the user clicks the control.")]
		public event OBDELIXRibbonOnAction_EventHandler OnClick;
        #endregion OBDELIXRibbonSplitButton Events
        #region Class Data
		/// <summary>
		/// Set on the first managed Dispose so that a later call does not dispose the child
		/// collection again.
		/// </summary>
		private System.Boolean disposed = false;
        /// <summary>
        /// Child limit of 1, used in two places: it is passed to the collection and returned by
        /// GetControlsRestricted. Together with allowedTypes this gives room for a single menu.
        /// </summary>
        private int collectionRestricted = 1;
        private System.ComponentModel.Container components = null;
        private OBDELIXRibbonControlCollection controls = null;
        /// <summary>
        /// Stored locally and used three ways: it picks toggleButton or button as the wrapped
        /// element, adds getPressed, and chooses which onAction callback name is written.
        /// </summary>
        private bool toggleButton = false;
        /// <summary>
        /// Re-entry guard: while an OnClick handler is running, further actions that arrive are
        /// ignored.
        /// </summary>
        private bool inUse = false;
		/// <summary>
		/// Returned by GetAllowedTypes; menus are the only child type listed.
		/// </summary>
		private System.Type[] allowedTypes = new System.Type[] { typeof(OBDELIXRibbonMenu) };
        #endregion Class Data
        #region OBDELIXRibbonSplitButton Constructors

        /// <summary>
        /// Initializes a new instance of the OBDELIXRibbonSplitButton class.
        /// </summary>
        /// <param name="container">The OBDELIXRibbonSplitButton container</param>
        public OBDELIXRibbonSplitButton(System.ComponentModel.IContainer container)
        {
            ///
            /// Required for Windows.Forms Class Composition Designer support
            ///
            container.Add(this);
            // Must run in both constructors, because Controls, Validate, GetTitle and Dispose all
            // use the collection it creates.
            InitializeComponent();
        }

        /// <summary>
        /// Initializes a new instance of the OBDELIXRibbonSplitButton class.
        /// </summary>
        public OBDELIXRibbonSplitButton()
		{
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
			InitializeComponent();
		}
        #endregion OBDELIXRibbonSplitButton Constructors
        #region OBDELIXRibbonSplitButton Implementation

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">True if we are releasing managed resources.</param>
	    protected override void Dispose( bool disposing )
		{
			///
			// Dispose(bool disposing) executes in two distinct scenarios.
			// If disposing == true, the method has been called directly
			// or indirectly by a user code. 
			// If disposing == false, the method has been called by the
			// runtime from inside the finalizer and you should not reference
			// other objects. Only unmanaged resources can be disposed.
			///
            if (disposing && !this.disposed)
            {
                // The flag is set before the collection is disposed, so the guard stays closed
                // even if that call throws.
                this.disposed = true;
                this.controls.Dispose();
            }
            // The base class runs on every call, in both the managed and the finalizer path.
            base.Dispose(disposing);
		}
		/// <summary>
		// Required method for Designer support - do not modify
		// the contents of this method with the code editor
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
            this.controls = new OBDELIXRibbonControlCollection(this, this.collectionRestricted);
		}

        #endregion OBDELIXRibbonSplitButton Implementation
        #region OBDELIXRibbonSplitButton Interface
        [Description("Ribbon types for which the Ribbon control will be shown."),
        TypeConverter(typeof(OBDELIXRibbonsConvertor)),
        DefaultValue(OBDELIXRibbons.msrOutlookMailRead | OBDELIXRibbons.msrOutlookMailCompose | OBDELIXRibbons.msrExcelWorkbook | OBDELIXRibbons.msrWordDocument | OBDELIXRibbons.msrAccessDatabase | OBDELIXRibbons.msrPowerPointPresentation), 
        Browsable(true), 
        Editor(typeof(OBDELIXRibbonsEditor), typeof(UITypeEditor))]
        public OBDELIXRibbons Ribbons
        {
            get { return this.AsRibbon.Ribbons; }
            set { this.AsRibbon.Ribbons = value; }
        }

        [Description("A string value representing the control's Id."),Browsable(true),DefaultValue("")]
        public string Id
        {
            get { return this.AsRibbon.Id; }
            set { this.AsRibbon.Id = value; }
        }

        [Description("A string value representing the Id of a built-in Ribbon control."),Browsable(true),DefaultValue("")]
        public string IdMso
        {
            get { return this.AsRibbon.IdMso; }
            set { this.AsRibbon.IdMso = value; }
        }

        [Description("Specifies the index of an image in an Imagelist that supplies images for the control."),
        TypeConverter(typeof(AdvancedImageIndexConverter)), 
        Browsable(true), 
        RefreshProperties(RefreshProperties.Repaint),
        DefaultValue(-1), 
        Editor(typeof(OBDELIXImageIndexEditor), typeof(UITypeEditor))]
        public int Image
        {
            // Index into ImageList; it is compared with zero in GetWrappedAttributes, where a
            // value of 0 or more adds the getImage callback.
            get { return this.AsRibbon.Image; }
            set { this.AsRibbon.Image = value; }
        }
        
        [Description("Returns or sets the button image color to be transparent when the bitmap is drawn."), Browsable(true)]
        public System.Drawing.Color ImageTransparentColor
        {
            get { return this.AsRibbon.ImageTransparentColor; }
            set { this.AsRibbon.ImageTransparentColor = value; }
        }
        
        [Description("The ImageList component providing images for the control."),Browsable(true),DefaultValue(null),RefreshProperties(RefreshProperties.Repaint)]
        public System.Windows.Forms.ImageList ImageList
        {
            get { return this.AsRibbon.ImageList; }
            set { this.AsRibbon.ImageList = value; }
        }

        [Description("The Id of a built-in image."),Browsable(true),RefreshProperties(RefreshProperties.Repaint), DefaultValue("")]
        public string ImageMso
        {
            get { return this.AsRibbon.ImageMso; }
            set { this.AsRibbon.ImageMso = value; }
        }
        
        [Description("The control will be inserted after a built-in Ribbon control identified by the IdMso specified in this property."),Browsable(true), DefaultValue(""), RefreshProperties(RefreshProperties.Repaint)]
        public string InsertAfterIdMso
        {
            get { return this.AsRibbon.InsertAfterIdMso; }
            set { this.AsRibbon.InsertAfterIdMso = value; }
        }

        [Description("The control will be inserted after a custom Ribbon control identified by the Id specified in this property."),Browsable(true),DefaultValue(""), RefreshProperties(RefreshProperties.Repaint)]
        public string InsertAfterId
        {
            get { return this.AsRibbon.InsertAfterId; }
            set { this.AsRibbon.InsertAfterId = value; }
        }

        [Description("The control will be inserted before a built-in Ribbon control identified by the IdMso specified in this property."),Browsable(true),DefaultValue(""), RefreshProperties(RefreshProperties.Repaint)]
        public string InsertBeforeIdMso
        {
            get { return this.AsRibbon.InsertBeforeIdMso; }
            set { this.AsRibbon.InsertBeforeIdMso = value; }
        }

        [Description("The control will be inserted before a custom Ribbon control identified by the Id specified in this property."),Browsable(true),DefaultValue(""), RefreshProperties(RefreshProperties.Repaint)]
        public string InsertBeforeId
        {
            get { return this.AsRibbon.InsertBeforeId; }
            set { this.AsRibbon.InsertBeforeId = value; }
        }

        [Description("The caption string of the control."),Browsable(true),DefaultValue("")]
        public string Caption
        {
            get { return this.AsRibbon.Caption; }
            set { this.AsRibbon.Caption = value; }
        }

        [Description("True if the caption is visible."),Browsable(true),DefaultValue(true)]
        public bool ShowCaption
        {
            get { return this.AsRibbon.ShowCaption; }
            set { this.AsRibbon.ShowCaption = value; }
        }

        [Description("The description of the control."),Browsable(true),DefaultValue("")]
        public string Description
        {
            get { return this.AsRibbon.Description; }
            set { this.AsRibbon.Description = value; }
        }
        
        [Description("Controls of the ribbon split button."),Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public OBDELIXRibbonControlCollection Controls
        {
            get
            {
                return this.controls;
            }
            set
            {
                this.controls = value;
            }
        }

        /// <summary>
        /// Used only through the getSize callback, which GetAttributes adds just when the owner and
        /// root allow it.
        /// </summary>
        [Description("Returns or sets the size of the control."),Browsable(true),DefaultValue(OBDELIXRibbonXControlSize.Regular)]
        public OBDELIXRibbonXControlSize Size
        {
            get { return this.AsRibbon.Size; }
            set { this.AsRibbon.Size = value; }
        }

        /// <summary>
        /// Not forwarded to AsRibbon, unlike the other properties here.
        /// </summary>
        [Description("Specifies if the control is a ToggleButton control."),Browsable(true),DefaultValue(false)]
        public bool ToggleButton
        {
            get { return this.toggleButton; }
            set { this.toggleButton = value; }
        }

        [Description("True if the control is pressed."),Browsable(true),DefaultValue(false)]
        public bool Pressed
        {
            get { return this.AsRibbon.Pressed; }
            set { this.AsRibbon.Pressed = value; }
        }

        [Description("True if the control is enabled."),Browsable(true),DefaultValue(true)]
        public bool Enabled
        {
            get { return this.AsRibbon.Enabled; }
            set { this.AsRibbon.Enabled = value; }
        }

		[Description("True if the control is visible."), Browsable(true), DefaultValue(true)]
        public bool Visible
        {
            get { return this.AsRibbon.Visible; }
            set { this.AsRibbon.Visible = value; }
        }

        [Description("The text string shown when the user moves the mouse pointer over the control."),Browsable(true),DefaultValue("")]
        public string SuperTip
        {
            get { return this.AsRibbon.SuperTip; }
            set { this.AsRibbon.SuperTip = value; }
        }

        [Description("The text string shown when the user moves the mouse pointer over the control."),Browsable(true),DefaultValue("")]
        public string ScreenTip
        {
            get { return this.AsRibbon.ScreenTip; }
            set { this.AsRibbon.ScreenTip = value; }
        }
        
        [Description("Returns or sets a string value indicating the key or key combination to be pressed on the keyboard in order to access the control."),Browsable(true),DefaultValue("")]
        public string KeyTip
        {
            get { return this.AsRibbon.KeyTip; }
            set { this.AsRibbon.KeyTip = value; }
        }
        #endregion OBDELIXRibbonSplitButton Interface
        #region OBDELIXRibbonSplitButton Internal Methods

        protected override void DoInternalAction(OBDELIXRibbonOnActionEventArgs e)
        {
            // Nothing happens when there are no subscribers, or when a handler is already running
            // and its own work triggers another action.
            if (this.OnClick != null && !this.inUse)
            {
                this.inUse = true;
                try
                {
                    // Handler exceptions are wrapped and passed to the module's DoError rather
                    // than allowed to propagate out of the ribbon callback.
                    this.OnClick(this, e.Control, e.Pressed);
                }
                catch (Exception catchedExc)
                {
                    AsRibbon.OBDELIXModule.DoError(this, OBDELIXExternalException.Wrap(catchedExc));
                }
                finally { this.inUse = false; }
            }
        }
        #endregion OBDELIXRibbonSplitButton Internal Methods
        #region OBDELIXRibbonSplitButton overrides

        /// <summary>
        /// Outer element name; the inner button's name comes from GetWrappedXmlType.
        /// </summary>
        protected override string GetXmlType()
        {
            return "splitButton";
        }

        protected override SortedList GetAttributes()
        {
            SortedList list = new SortedList();
            var ribbon = AsRibbon;

            // A built-in split button writes literal showLabel, enabled and keytip values, while a
            // custom one names run-time callbacks for them.
            if (this.IdMso != string.Empty)
            {
                list["idMso"] = ribbon.IdMso;
                // When the owning control is itself built-in, only idMso is written, with no
                // placement, size or visibility attributes.
                if (AsRibbon.Collection.Owner.AsRibbon.IdMso != string.Empty) return list;
                list["showLabel"] = ribbon.ShowCaption ? "true" : "false";
                list["enabled"] = ribbon.Enabled ? "true" : "false";
                if (ribbon.KeyTip != string.Empty) list["keytip"] = ribbon.KeyTip;
            }
            else
            {
                // With a module namespace the id is qualified with the default prefix, otherwise
                // the plain id attribute is used.
                if (ribbon.OBDELIXModule.Namespace != string.Empty)
                    list["idQ"] = "default:" + ribbon.Id;
                else
                    list["id"] = ribbon.Id;
                list["getShowLabel"] = "getShowLabel_Callback";
                list["getEnabled"] = "getEnabled_Callback";
                list["getKeytip"] = "getKeytip_Callback";
            }
            
            // At most one placement attribute is written, chosen in the order after-built-in,
            // after-custom, before-built-in, before-custom.
            if (ribbon.InsertAfterIdMso != string.Empty) list["insertAfterMso"] = ribbon.InsertAfterIdMso;
            else if (ribbon.InsertAfterId != string.Empty) list["insertAfterQ"] = ribbon.InsertAfterId;
            else if (ribbon.InsertBeforeIdMso != string.Empty) list["insertBeforeMso"] = ribbon.InsertBeforeIdMso;
            else if (ribbon.InsertBeforeId != string.Empty) list["insertBeforeQ"] = ribbon.InsertBeforeId;

            // Size is left out inside a menu, inside a button group, or under an Office menu root.
            // Any other owner gets the getSize callback.
            if (!(ribbon.Collection.Owner is OBDELIXRibbonMenu) && !(ribbon.Collection.Owner is OBDELIXRibbonButtonGroup) && !(this.GetRoot() is OBDELIXRibbonOfficeMenu))
                list["getSize"] = "getSize_Callback";

            // Reached by both built-in and custom controls unless the early return above was
            // taken.
            list["getVisible"] = "getVisible_Callback";
            return list;
        }

        /// <summary>
        /// Attributes for the inner button. A built-in split button gets an empty list, since every
        /// entry is set inside the custom branch.
        /// </summary>
        protected override SortedList GetWrappedAttributes()
        {
            SortedList list = new SortedList();
            var ribbon = AsRibbon;

            if (this.IdMso == string.Empty)
            {
                // The _wrapped suffix keeps the inner button's id apart from the outer one; with a
                // namespace, Id "sb1" becomes idQ "default:sb1_wrapped".
                if (ribbon.OBDELIXModule.Namespace != string.Empty)
                    list["idQ"] = "default:" + ribbon.Id + "_wrapped";
                else
                    list["id"] = ribbon.Id + "_wrapped";

                if (ribbon.ImageMso != string.Empty) list["imageMso"] = ribbon.ImageMso;
                if (ribbon.Image >= 0) list["getImage"] = "getImage_Callback";

                // showImage is true when either a built-in image name or a non-negative image
                // index is set. Both sources may be written at once.
                if (ribbon.ImageMso != string.Empty || ribbon.Image >= 0) list["showImage"] = "true";
                else list["showImage"] = "false";

                list["getLabel"] = "getLabel_Callback";
                list["getSupertip"] = "getSuperTip_Callback";
                list["getScreentip"] = "getScreenTip_Callback";
                list["getDescription"] = "getDescription_Callback";

                // A toggle also reports its pressed state, and its clicks go to the state-carrying
                // onAction callback instead of the common one.
                if (this.ToggleButton)
                {
                    list["getPressed"] = "getPressed_Callback";
                    list["onAction"] = "onActionState_Callback";
                }
                else
                    list["onAction"] = "onActionCommon_Callback";
            }

            return list;
        }
        protected override OBDELIXRibbonCustomControl GetRoot()
        {
            // Asks the control that owns this split button's collection for its Root.
            // GetAttributes uses the result to decide about getSize.
            return this.AsRibbon.Collection.Owner.AsRibbon.Root;
        }

        protected override OBDELIXRibbonControlCollection GetControls()
        {
            return this.controls;
        }

        protected override OBDELIXRibbonControlCollection GetItems()
        {
            // A split button has no separate item list; its menu comes only from GetControls.
            return null;
        }

        protected override string GetWrappedXmlType()
        {
            // Matches the choice of onAction callback in GetWrappedAttributes, so a toggle flag
            // set on one side is seen on both.
            if (this.ToggleButton)
                return "toggleButton";
            else
                return "button";
        }

        protected override string GetTitle()
        {
            // The title comes from the first child, the menu, when one exists. Otherwise the base
            // class supplies it.
            if (this.Controls != null && this.Controls.Count > 0)
                return Controls[0].AsRibbon.Title;
            else
                return base.GetTitle();
        }

        protected override bool Validate()
        {
            // A custom split button without a menu child fails validation, while a built-in one
            // passes even with no children.
            if (this.IdMso == string.Empty && this.Controls.Count == 0) return false;
            return true;
        }

        /// <summary>
        /// Returns the same limit of 1 that was given to the collection.
        /// </summary>
        protected override int GetControlsRestricted() { return this.collectionRestricted; }

        /// <summary>
        /// Returns an array of control types allowed
        /// </summary>
        /// <returns></returns>
        protected override System.Type[] GetAllowedTypes()
        {
            // Each call returns the same single-entry array instance.
            return this.allowedTypes;
        }
        #endregion OBDELIXRibbonSplitButton overrides
	}
}
