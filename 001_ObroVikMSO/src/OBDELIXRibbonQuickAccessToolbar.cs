namespace ObroVik.MSO
{
    /// <summary>
    /// This control is a containers for the Quick Access Toolbar, which provides the user with fast access
    /// to commands. The toolbar has a single pre-defined attach point, it cannot be scrolled, and it cannot
    /// include menus.
    /// </summary>
    [System.ComponentModel.DesignTimeVisible(true)]
    [System.Drawing.ToolboxBitmap (typeof(ObroVik.MSO.OBDELIXRibbonQuickAccessToolbar), "RibbonQAT.bmp")]
    [System.Runtime.InteropServices.ComVisible(false), System.ComponentModel.ToolboxItem(false)]
	public sealed class OBDELIXRibbonQuickAccessToolbar : OBDELIXRibbonCustomControl
	{
        #region del
        #region Designer generated code

        private bool disposed = false;
        /// <summary>
        /// This value is passed unchanged to the collection and returned by GetControlsRestricted.
        /// </summary>
        private int collectionRestricted = 1000; 
        private System.ComponentModel.Container components = null;

        private OBDELIXRibbonControlCollection controls = null;

        /// <summary>
        /// Only buttons and separators are accepted. Menus and other container types cannot be
        /// added to the Quick Access Toolbar.
        /// </summary>
        private System.Type[] allowedTypes = new System.Type[]{
                                                                  typeof(OBDELIXRibbonButton),
                                                                  typeof(OBDELIXRibbonSeparator)};

        /// <summary>
        /// This constructor is used to create the control
        /// </summary>
        /// <param name="container">The container</param>
        public OBDELIXRibbonQuickAccessToolbar(System.ComponentModel.IContainer container)
		{
			///
			/// Required to support the Windows.Forms Class Composition Designer
			///
			container.Add(this);

			//
			// Required by the Windows.Forms Designer
			//
			InitializeComponent();
		}

        /// <summary>
        /// This constructor is used to create the control
        /// </summary>
        /// <returns>The <i>OBDELIXRibbonQuickAccessToolbar</i> instance.</returns>
        /// <remarks>Use this constructor while creating the control in the Visual designer</remarks>
        public OBDELIXRibbonQuickAccessToolbar() 
		{
			//
			// Required by the Windows.Forms Designer
			//
			InitializeComponent();
		}

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor
        /// </summary>
        private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            this.controls = new OBDELIXRibbonControlCollection(this, this.collectionRestricted);
        }

        /// <summary>
        /// Clean up any resources being used
        /// </summary>
        protected override void Dispose(bool disposing)
		{
			// The flag guards against disposing the child collection twice. The base Dispose is
			// still called every time.
			if (disposing && !disposed)
			{
                disposed = true;
                this.controls.Dispose();
            }

			base.Dispose(disposing);
		}
        #endregion
        #endregion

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
        [System.ComponentModel.TypeConverter(typeof (ObroVik.MSO.OBDELIXRibbonsConvertor))]
        [System.ComponentModel.Editor(typeof (ObroVik.MSO.OBDELIXRibbonsEditor), typeof (System.Drawing.Design.UITypeEditor))]
		public OBDELIXRibbons Ribbons 
        {
            get
            {
                return this.AsRibbon.Ribbons;
            }
            set
            {
                this.AsRibbon.Ribbons = value;
            }
        }

        /// <summary>
        /// Controls of the Quick Access Toolbar.
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.Description("Controls of the Quick Access Toolbar.")]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
        [System.ComponentModel.TypeConverter(typeof (ObroVik.MSO.OBDELIXRibbonControlCollectionConverter))]
        [System.ComponentModel.Editor(typeof (ObroVik.MSO.OBDELIXRibbonCollectionEditor), typeof (System.Drawing.Design.UITypeEditor))]
        public OBDELIXRibbonControlCollection Controls 
        {
            get
            {
                return this.controls;
            }
            // Assigning a new collection does not dispose the previous one.
            set
            {
                this.controls = value;
            }
        }
        #endregion

        #region Custom Code

        #region OBDELIXRibbonCustomControl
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
            // The toolbar has no dropdown items. Null is returned, not an empty collection.
            return null;
        }

        /// <summary>
        /// Gets the XML element name of the Quick Access Toolbar.
        /// </summary>
        /// <returns>A string value.</returns>
        protected override string  GetXmlType()
        {
            return "qat";
        }

        /// <summary>
        /// Gets a collection of the Quick Access Toolbar XML attributes.
        /// </summary>
        protected override System.Collections.SortedList GetAttributes()
        {
            // The qat element is always written with no attributes. It has no id, visibility or
            // position, so properties such as Ribbons do not appear in it.
            return new System.Collections.SortedList();
        }

        /// <summary>
        /// Gets the root control that this custom control instance belongs to.
        /// </summary>
        /// <returns>A root OBDELIXRibbonCustomControl instance</returns>
        protected override ObroVik.MSO.OBDELIXRibbonCustomControl GetRoot()
        {
            // The toolbar is its own root. Controls added to it resolve their root to this
            // instance and not to any ribbon tab.
            return this;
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
