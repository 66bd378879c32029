namespace ObroVik.MSO
{
    /// <summary>
    /// This control represents a container whose children are laid out either horizontally or vertically.
    /// </summary>
    [System.ComponentModel.DesignTimeVisible(false)]
    [System.Runtime.InteropServices.ComVisible(false), System.ComponentModel.ToolboxItem(false)]
    public class OBDELIXRibbonBox : OBDELIXRibbonCustomControl
    {
        #region del
        #region Designer generated code



        private bool disposed = false;
        /// <summary>
        /// This value is passed unchanged to the collection in InitializeComponent, and
        /// GetControlsRestricted returns it as well.
        /// </summary>
        private int collectionRestricted = 1000;
        private System.ComponentModel.Container components = null;

        private OBDELIXRibbonControlCollection controls = null;

        private OBDELIXRibbonXBoxStyle boxStyle = OBDELIXRibbonXBoxStyle.Horizontal;

        private bool shared = false;

        /// <summary>
        /// The box lists its own type, so boxes can be nested inside boxes. Types not listed here
        /// are what GetAllowedTypes reports as disallowed for Controls.
        /// </summary>
        private System.Type[] allowedTypes = new System.Type[]{
                                                                  typeof(OBDELIXRibbonBox),
                                                                  typeof(OBDELIXRibbonButton),
                                                                  typeof(OBDELIXRibbonButtonGroup),
                                                                  typeof(OBDELIXRibbonCheckBox),
                                                                  typeof(OBDELIXRibbonComboBox),
                                                                  typeof(OBDELIXRibbonDropDown),
                                                                  typeof(OBDELIXRibbonEditBox),
                                                                  typeof(OBDELIXRibbonGallery),
                                                                  typeof(OBDELIXRibbonLabel),
                                                                  typeof(OBDELIXRibbonMenu),
                                                                  typeof(OBDELIXRibbonSplitButton)};

        /// <summary>
        /// This constructor is used to create the control.
        /// </summary>
        /// <param name="container">The container instance.</param>
        public OBDELIXRibbonBox(System.ComponentModel.IContainer container)
        {
            ///
            /// Required to support the Windows.Forms Class Composition Designer
            ///
            container.Add((System.ComponentModel.IComponent)this);

            //
            // Required by the Windows.Forms Designer
            //
            InitializeComponent();
        }

        /// <summary>
        /// This constructor is used to create the control.
        /// </summary>
        /// <returns>The <i>OBDELIXRibbonBox</i> instance</returns>
        /// <remarks>Use this constructor while creating the control in the visual designer.</remarks>
        public OBDELIXRibbonBox()
        {
            //
            // Required by the Windows.Forms Designer
            //
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The flag keeps a second Dispose(true) from disposing the child collection twice.
            // Base disposal still runs on every call.
            if (disposing && !disposed)
            {
                disposed = true;
                // The box owns its child collection, so disposing the box also disposes the
                // collection.
                this.controls.Dispose();
            }

            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.controls = new OBDELIXRibbonControlCollection(this, this.collectionRestricted);
        }
        #endregion
        #endregion

        /// <summary>
        /// Specifies if the control belongs to the 'shared' namespace.
        /// </summary>
        [System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue(false)]
        [System.ComponentModel.Description("Specifies if the control belongs to the 'shared' namespace.")]
        public bool Shared
        {
            get
            {
                return this.shared;
            }
            set
            {
                this.shared = value;
            }
        }

        #region IADXRibbonComponent

        /// <summary>
        /// Ribbon types for which the Ribbon control will be shown.
        /// </summary>
        [System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue(
             OBDELIXRibbons.msrOutlookMailRead |
             OBDELIXRibbons.msrOutlookMailCompose |
             OBDELIXRibbons.msrExcelWorkbook |
             OBDELIXRibbons.msrWordDocument |
             OBDELIXRibbons.msrAccessDatabase |
             OBDELIXRibbons.msrPowerPointPresentation)]
        [System.ComponentModel.Description("Ribbon types for which the Ribbon control will be shown.")]
        [System.ComponentModel.TypeConverter(typeof(ObroVik.MSO.OBDELIXRibbonsConvertor))]
        [System.ComponentModel.Editor(typeof(ObroVik.MSO.OBDELIXRibbonsEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public OBDELIXRibbons Ribbons
        {
            get
            {
                // Ribbons and the other ribbon properties below are stored on AsRibbon, not in
                // fields of this class. GetAttributes reads them back through that same interface.
                return this.AsRibbon.Ribbons;
            }
            set
            {
                this.AsRibbon.Ribbons = value;
            }
        }

        /// <summary>
        /// A string value representing the control's Id.
        /// </summary>
        [System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]
        [System.ComponentModel.Description("A string value representing the control's Id.")]
        public string Id
        {
            get
            {
                return this.AsRibbon.Id;
            }
            set
            {
                this.AsRibbon.Id = value;
            }
        }

        /// <summary>
        /// A string value representing the Id of a built-in Ribbon control.
        /// </summary>
        [System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]
        [System.ComponentModel.Description("A string value representing the Id of a built-in Ribbon control.")]
        public string IdMso
        {
            get
            {
                return this.AsRibbon.IdMso;
            }
            set
            {
                this.AsRibbon.IdMso = value;
            }
        }

        /// <summary>
        /// The control will be inserted after a built-in Ribbon control identified by the IdMso specified in this property.
        /// </summary>
        [System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]
        [System.ComponentModel.Description("The control will be inserted after a built-in Ribbon control identified by the IdMso specified in this property.")]
        [System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)]
        public string InsertAfterIdMso
        {
            get
            {
                return this.AsRibbon.InsertAfterIdMso;
            }
            set
            {
                this.AsRibbon.InsertAfterIdMso = value;
            }
        }

        /// <summary>
        /// The control will be inserted after a custom Ribbon control identified by the Id specified in this property.
        /// </summary>
        [System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]
        [System.ComponentModel.Description("The control will be inserted after a custom Ribbon control identified by the Id specified in this property.")]
        [System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)]
        public string InsertAfterId
        {
            get
            {
                return this.AsRibbon.InsertAfterId;
            }
            set
            {
                this.AsRibbon.InsertAfterId = value;
            }
        }

        /// <summary>
        /// The control will be inserted before a built-in Ribbon control identified by the IdMso specified in this property.
        /// </summary>
        [System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]
        [System.ComponentModel.Description("The control will be inserted before a built-in Ribbon control identified by the IdMso specified in this property.")]
        [System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)]
        public string InsertBeforeIdMso
        {
            get
            {
                return this.AsRibbon.InsertBeforeIdMso;
            }
            set
            {
                this.AsRibbon.InsertBeforeIdMso = value;
            }
        }

        /// <summary>
        /// The control will be inserted before a custom Ribbon control identified by the Id specified in this property.
        /// </summary>
        [System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue("")]
        [System.ComponentModel.Description("The control will be inserted before a custom Ribbon control identified by the Id specified in this property.")]
        [System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)]
        public string InsertBeforeId
        {
            get
            {
                return this.AsRibbon.InsertBeforeId;
            }
            set
            {
                this.AsRibbon.InsertBeforeId = value;
            }
        }

        /// <summary>
        /// True if the control is visible.
        /// </summary>
        [System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue(true)]
        [System.ComponentModel.Description("True if the control is visible.")]
        public bool Visible
        {
            get
            {
                return this.AsRibbon.Visible;
            }
            set
            {
                this.AsRibbon.Visible = value;
            }
        }

        #endregion

        /// <summary>
        /// Controls of the ribbon box.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        [System.ComponentModel.Description("Controls of the ribbon box.")]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
        public OBDELIXRibbonControlCollection Controls
        {
            get
            {
                return this.controls;
            }
            // Replacing the collection does not dispose the old one. Only the collection held at
            // disposal time is disposed.
            set
            {
                this.controls = value;
            }
        }
        /// <summary>
        /// Returns or sets the Ribbon box style.
        /// </summary>
        [System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue(ObroVik.MSO.OBDELIXRibbonXBoxStyle.Horizontal)]
        [System.ComponentModel.Description("Returns or sets the Ribbon box style.")]
        public OBDELIXRibbonXBoxStyle BoxStyle
        {
            get
            {
                return boxStyle;
            }
            set
            {
                boxStyle = value;
            }
        }
        #endregion

        #region Custom Code

        #region OBDELIXRibbonCustomControl

        /// <summary>
        /// Gets the current Ribbon box type as a string.
        /// </summary>
        /// <returns>A string value.</returns>
        protected override string  GetXmlType()
        {
            return "box";
        }

        /// <summary>
        /// Gets a collection of the current Ribbon box XML attributes.
        /// </summary>
        protected override System.Collections.SortedList GetAttributes()
        {
            // SortedList keeps the keys in ordinal-sorted order, so attributes are emitted in a
            // stable alphabetical order whatever order they are added in.
            System.Collections.SortedList attArray = new System.Collections.SortedList();
            IADXRibbonComponent iRibbon = this.AsRibbon;
            // A shared box writes a fixed visible value taken from Visible at generation time. A
            // non-shared box instead names a callback, so its visibility is requested at run time.
            if (this.shared)
            {
                attArray["visible"] = iRibbon.Visible ? "true" : "false";
                // In the shared branch the id is always written, since IdMso is not consulted
                // here. When the module has a namespace, the id is qualified with the "shared:"
                // prefix, so Id "box1" becomes idQ "shared:box1". Otherwise the plain id attribute
                // is used.
                if (iRibbon.OBDELIXModule.Namespace != string.Empty)
                    attArray["idQ"] = "shared:" + iRibbon.Id;
                else
                    attArray["id"] = iRibbon.Id;

                // Only one insert position is emitted, in this order of precedence: after a
                // built-in, after a custom, before a built-in, before a custom. If
                // InsertAfterIdMso and InsertBeforeId are both set, only insertAfterMso appears.
                // If all four are empty, no position attribute is written.
                if (iRibbon.InsertAfterIdMso != string.Empty)
                    attArray["insertAfterMso"] = iRibbon.InsertAfterIdMso;
                else if (iRibbon.InsertAfterId != string.Empty)
                    attArray["insertAfterQ"] = iRibbon.InsertAfterId;
                else if (iRibbon.InsertBeforeIdMso != string.Empty)
                    attArray["insertBeforeMso"] = iRibbon.InsertBeforeIdMso;
                else if (iRibbon.InsertBeforeId != string.Empty)
                    attArray["insertBeforeQ"] = iRibbon.InsertBeforeId;

                // Only the two listed styles produce a boxStyle attribute. Any other enum value
                // leaves it out.
                if (this.boxStyle == OBDELIXRibbonXBoxStyle.Horizontal)
                    attArray["boxStyle"] = "horizontal";
                else if (this.boxStyle == OBDELIXRibbonXBoxStyle.Vertical)
                    attArray["boxStyle"] = "vertical";
            }
            else
            {
                // In the non-shared branch the Visible property is not written at all. Visibility
                // comes only from the named callback.
                attArray["getVisible"] = "getVisible_Callback";
                // A non-empty IdMso makes the box refer to a built-in control. In that case only
                // idMso and getVisible are written, and Id, the insert positions and BoxStyle are
                // ignored.
                if (IdMso != string.Empty)
                    attArray["idMso"] = iRibbon.IdMso;
                else
                {
                    // The id is qualified with "default:" here, not "shared:". So Id "box1" under
                    // a namespaced module becomes idQ "default:box1".
                    if (iRibbon.OBDELIXModule.Namespace != string.Empty)
                        attArray["idQ"] = "default:" + iRibbon.Id;
                    else
                        attArray["id"] = iRibbon.Id;

                    if (iRibbon.InsertAfterIdMso != string.Empty)
                        attArray["insertAfterMso"] = iRibbon.InsertAfterIdMso;
                    else if (iRibbon.InsertAfterId != string.Empty)
                        attArray["insertAfterQ"] = iRibbon.InsertAfterId;
                    else if (iRibbon.InsertBeforeIdMso != string.Empty)
                        attArray["insertBeforeMso"] = iRibbon.InsertBeforeIdMso;
                    else if (iRibbon.InsertBeforeId != string.Empty)
                        attArray["insertBeforeQ"] = iRibbon.InsertBeforeId;

                    if (this.boxStyle == OBDELIXRibbonXBoxStyle.Horizontal)
                        attArray["boxStyle"] = "horizontal";
                    else if (this.boxStyle == OBDELIXRibbonXBoxStyle.Vertical)
                        attArray["boxStyle"] = "vertical";
                }
            }
            return attArray;
        }

        /// <summary>
        /// Gets the root control that this custom control instance belongs to.
        /// </summary>
        /// <returns>A root OBDELIXRibbonCustomControl instance</returns>
        protected override ObroVik.MSO.OBDELIXRibbonCustomControl GetRoot()
        {
            // The root is found through the owning collection's owner. A box that has not been
            // added to a collection has no owner to walk through. Nested boxes reach the root by
            // repeating this step up the chain.
            return this.AsRibbon.Collection.Owner.AsRibbon.Root;
        }

        /// <summary>
        /// Gets a collection of custom controls contained within the current custom control instance.
        /// </summary>
        /// <returns>A collection of controls</returns>
        protected override ObroVik.MSO.OBDELIXRibbonControlCollection GetControls()
        {
            return this.controls;
        }

        /// <summary>
        /// Gets a collection of dropdown items corresponding the current custom control instance.
        /// </summary>
        /// <returns>A collection of dropdown items</returns>
        protected override ObroVik.MSO.OBDELIXRibbonControlCollection GetItems()
        {
            // A box has controls but no dropdown items. Callers get null here, not an empty
            // collection.
            return null;
        }

        /// <summary>
        /// Gets the restriction value passed to the control collection.
        /// </summary>
        /// <returns>An integer value</returns>
        protected override int GetControlsRestricted()
        {
            return this.collectionRestricted;
        }

        /// <summary>
        /// Gets the array of the control types that are respectively allowed to be added to the control's collection of subcontrols.
        /// </summary>
        /// <returns>An array of <i>System.Type</i></returns>
        protected override System.Type[] GetAllowedTypes()
        {
            return this.allowedTypes;
        }

        #endregion

        #endregion
    }
}
