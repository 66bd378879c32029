/*
 * Models a ribbon button group: a container that holds buttons, menus, galleries and split buttons
 * and turns its settings into the attributes of a buttonGroup element. Most properties pass
 * straight through to the AsRibbon object from the base class. Only the Shared flag and the child
 * collection are stored here. Both constructors run InitializeComponent, which creates that
 * collection before anything reads Controls. The base class calls the protected overrides to get
 * the element name, attributes, children, allowed child types and child limit. GetRoot reaches the
 * root through the control that owns the collection this group sits in.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Runtime.InteropServices;
using System.Collections;

namespace ObroVik.MSO
{
    /// <summary>
    /// Kept out of the toolbox, the design surface and COM, so the group is reached as a child in
    /// some owner's control collection, which GetRoot relies on.
    /// </summary>
    [ToolboxItem(false)]
    [ComVisible(false),DesignTimeVisible(false)]
    public class OBDELIXRibbonButtonGroup : OBDELIXRibbonCustomControl
    {
        #region Class Data
        /// <summary>
        /// Set on the first managed Dispose so that a later call does not dispose the child
        /// collection a second time.
        /// </summary>
        private System.Boolean disposed = false;
        /// <summary>
        /// Child limit, used in two places: it is passed to the collection in InitializeComponent
        /// and returned by GetControlsRestricted.
        /// </summary>
        private int collectionRestricted = 1000;
        private System.ComponentModel.Container components = null;
        /// <summary>
        /// Created in InitializeComponent with this group as owner; Dispose disposes whichever
        /// instance the Controls setter last stored.
        /// </summary>
        private OBDELIXRibbonControlCollection controls = null;
        /// <summary>
        /// Picks the attribute layout in GetAttributes; unlike the other settings it is kept on
        /// this object, not on AsRibbon.
        /// </summary>
        private bool shared = false;
        /// <summary>
        /// Returned by GetAllowedTypes; each call hands out this same array instance.
        /// </summary>
        private System.Type[] allowedTypes = new System.Type[] { typeof(OBDELIXRibbonButton), typeof(OBDELIXRibbonMenu), typeof(OBDELIXRibbonGallery), typeof(OBDELIXRibbonSplitButton)};
        #endregion Class Data
        #region OBDELIXRibbonButtonGroup Constructors

        /// <summary>
        /// Initializes a new instance of the OBDELIXRibbonButtonGroup class.
        /// </summary>
        /// <param name="container">The OBDELIXRibbonButtonGroup container</param>
        public OBDELIXRibbonButtonGroup(System.ComponentModel.IContainer container)
        {
            ///
            /// Required for Windows.Forms Class Composition Designer support
            ///
            container.Add(this);
            // Must run in both constructors, because Controls, GetControls and Dispose all use the
            // collection it creates.
            InitializeComponent();
		}

        /// <summary>
        /// Initializes a new instance of the OBDELIXRibbonButtonGroup class.
        /// </summary>
        public OBDELIXRibbonButtonGroup()		
		{
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
			InitializeComponent();
        }
        #endregion OBDELIXRibbonButtonGroup Constructors
        #region OBDELIXRibbonButtonGroup Implementation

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
        #endregion OBDELIXRibbonButtonGroup Implementation
        #region OBDELIXRibbonButtonGroup Interface
        /// <summary>
        /// Only selects between the shared and default branches of GetAttributes.
        /// </summary>
        [Description("Specifies if the control belongs to the 'shared' namespace."), Browsable(true), DefaultValue(false)]
        public bool Shared
        {
            get { return this.shared; }
            set { this.shared = value; }
        }

        [Description("Ribbon types for which the Ribbon control will be shown."), TypeConverter(typeof(OBDELIXRibbonsConvertor)), DefaultValue(OBDELIXRibbons.msrOutlookMailRead | OBDELIXRibbons.msrOutlookMailCompose | OBDELIXRibbons.msrExcelWorkbook | OBDELIXRibbons.msrWordDocument | OBDELIXRibbons.msrAccessDatabase | OBDELIXRibbons.msrPowerPointPresentation), Browsable(true), Editor(typeof(OBDELIXRibbonsEditor), typeof(UITypeEditor))]
        public OBDELIXRibbons Ribbons
        {
            get { return this.AsRibbon.Ribbons; }
            set { this.AsRibbon.Ribbons = value; }
        }

        [Description("A string value representing the control's Id."), Browsable(true), DefaultValue("")]
        public string Id
        {
            get { return this.AsRibbon.Id; }
            set { this.AsRibbon.Id = value; }
        }

        [Description("A string value representing the Id of a built-in Ribbon control."), Browsable(true), DefaultValue("")]
        public string IdMso
        {
            get { return this.AsRibbon.IdMso; }
            set { this.AsRibbon.IdMso = value; }
        }

        [Description("The control will be inserted after a built-in Ribbon control identified by the IdMso specified in this property."), Browsable(true), DefaultValue(""), RefreshProperties(RefreshProperties.Repaint)]
        public string InsertAfterIdMso
        {
            get { return this.AsRibbon.InsertAfterIdMso; }
            set { this.AsRibbon.InsertAfterIdMso = value; }
        }

        [Description("The control will be inserted after a custom Ribbon control identified by the Id specified in this property."), Browsable(true), DefaultValue(""), RefreshProperties(RefreshProperties.Repaint)]
        public string InsertAfterId
        {
            get { return this.AsRibbon.InsertAfterId; }
            set { this.AsRibbon.InsertAfterId = value; }
        }

        [Description("The control will be inserted before a built-in Ribbon control identified by the IdMso specified in this property."), Browsable(true), DefaultValue(""), RefreshProperties(RefreshProperties.Repaint)]
        public string InsertBeforeIdMso
        {
            get { return this.AsRibbon.InsertBeforeIdMso; }
            set { this.AsRibbon.InsertBeforeIdMso = value; }
        }

        [Description("The control will be inserted before a custom Ribbon control identified by the Id specified in this property."), Browsable(true), DefaultValue(""), RefreshProperties(RefreshProperties.Repaint)]
        public string InsertBeforeId
        {
            get { return this.AsRibbon.InsertBeforeId; }
            set { this.AsRibbon.InsertBeforeId = value; }
        }

        [Description("True if the control is visible."), Browsable(true), DefaultValue(true)]
        public bool Visible
        {
            get { return this.AsRibbon.Visible; }
            set { this.AsRibbon.Visible = value; }
        }

        /// <summary>
        /// Content serialization makes the designer write out the child controls themselves; the
        /// setter replaces the collection object held here.
        /// </summary>
        [Description("Controls of the ribbon button group."), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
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
        #endregion OBDELIXRibbonButtonGroup Interface

        #region OBDELIXRibbonButtonGroup overrides

        /// <summary>
        /// Element name the base class uses when it writes this control.
        /// </summary>
        protected override string GetXmlType()
        {
            return "buttonGroup";
        }

        protected override SortedList GetAttributes()
        {
            SortedList list = new SortedList();
            var ribbon = AsRibbon;

            // Shared layout: visibility is a fixed true/false value, and IdMso is ignored.
            // Example: Namespace set, Id "g1", InsertAfterId "a", InsertBeforeIdMso "b" gives
            // visible, idQ "shared:g1", insertAfterQ "a".
            if (this.shared)
            {
                list["visible"] = ribbon.Visible ? "true" : "false";
                // With a module namespace the id is qualified with the shared prefix; without one,
                // the plain id attribute is used.
                if (ribbon.OBDELIXModule.Namespace != string.Empty)
                    list["idQ"] = "shared:" + ribbon.Id;
                else
                    list["id"] = ribbon.Id;
                // At most one placement attribute is emitted, taken in the order after-built-in,
                // after-custom, before-built-in, before-custom; later non-empty values are
                // dropped.
                if (ribbon.InsertAfterIdMso != string.Empty) list["insertAfterMso"] = ribbon.InsertAfterIdMso;
                else if (ribbon.InsertAfterId != string.Empty) list["insertAfterQ"] = ribbon.InsertAfterId;
                else if (ribbon.InsertBeforeIdMso != string.Empty) list["insertBeforeMso"] = ribbon.InsertBeforeIdMso;
                else if (ribbon.InsertBeforeId != string.Empty) list["insertBeforeQ"] = ribbon.InsertBeforeId;
            }
            else
            {
                // Default layout: visibility is resolved at run time through the named callback
                // instead of a fixed value.
                list["getVisible"] = "getVisible_Callback";
                // A built-in group is identified only by idMso and gets no id or placement
                // attributes.
                if (this.IdMso != string.Empty)
                    list["idMso"] = ribbon.IdMso;
                else
                {
                    // Same id choice as the shared branch, but with the default prefix.
                    if (ribbon.OBDELIXModule.Namespace != string.Empty)
                        list["idQ"] = "default:" + ribbon.Id;
                    else
                        list["id"] = ribbon.Id;
                    if (ribbon.InsertAfterIdMso != string.Empty) list["insertAfterMso"] = ribbon.InsertAfterIdMso;
                    else if (ribbon.InsertAfterId != string.Empty) list["insertAfterQ"] = ribbon.InsertAfterId;
                    else if (ribbon.InsertBeforeIdMso != string.Empty) list["insertBeforeMso"] = ribbon.InsertBeforeIdMso;
                    else if (ribbon.InsertBeforeId != string.Empty) list["insertBeforeQ"] = ribbon.InsertBeforeId;
                }
            }
            return list;
        }
        /// <summary>
        /// Asks the control that owns this group's collection for its Root, so the group must
        /// already be in a collection with an owner.
        /// </summary>
        protected override OBDELIXRibbonCustomControl GetRoot()
        {
            return this.AsRibbon.Collection.Owner.AsRibbon.Root;
        }

        protected override OBDELIXRibbonControlCollection GetControls()
        {
            return this.controls;
        }

        /// <summary>
        /// A group has no separate item list; its children come only from GetControls.
        /// </summary>
        protected override OBDELIXRibbonControlCollection GetItems()
        {
            return null;
        }
        protected override int GetControlsRestricted() { return this.collectionRestricted; }

        /// <summary>
        /// Returns an array of control types allowed
        /// </summary>
        /// <returns></returns>
        protected override System.Type[] GetAllowedTypes()
        {
            return this.allowedTypes;
        }
        #endregion OBDELIXRibbonButtonGroup overrides
    }
}
