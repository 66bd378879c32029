namespace ObroVik.MSO
{
    /// <summary>
    /// This control is a containers for the Ribbon Office menu, which serves as a miscellaneous home for any
    /// number of controls that support menu behavior.
    /// </summary>
    [System.ComponentModel.DesignTimeVisible(true)]
    [System.Drawing.ToolboxBitmap (typeof(ObroVik.MSO.OBDELIXRibbonOfficeMenu), "RibbonOfficeMenu.bmp")]
    [System.Runtime.InteropServices.ComVisible(false), System.ComponentModel.ToolboxItem(false)]
	public sealed class OBDELIXRibbonOfficeMenu : OBDELIXRibbonCustomControl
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
        /// Only controls with menu behaviour are accepted, and the separator type here is the menu
        /// separator. Plain boxes, labels and edit boxes cannot be added.
        /// </summary>
        private System.Type[] allowedTypes = new System.Type[]{
                                                                  typeof(OBDELIXRibbonButton),
                                                                  typeof(OBDELIXRibbonSplitButton),
                                                                  typeof(OBDELIXRibbonCheckBox),
                                                                  typeof(OBDELIXRibbonGallery),
                                                                  typeof(OBDELIXRibbonMenu),
                                                                  typeof(OBDELIXRibbonMenuSeparator)};

        /// <summary>
        /// This constructor is used to create the control.
        /// </summary>
        /// <param name="container">The container</param>
        public OBDELIXRibbonOfficeMenu(System.ComponentModel.IContainer container)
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
        /// This constructor is used to create the control.
        /// </summary>
        /// <returns>The <i>OBDELIXRibbonOfficeMenu</i> instance.</returns>
        /// <remarks>Use this constructor while creating the control in the visual designer</remarks>
		public OBDELIXRibbonOfficeMenu() 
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
			// The flag stops the child collection from being disposed twice. The base Dispose runs
			// on every call.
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
        /// Controls of the Ribbon Office menu.
        /// </summary>
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.Description("Controls of the Ribbon Office menu.")]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
        [System.ComponentModel.TypeConverter(typeof (ObroVik.MSO.OBDELIXRibbonControlCollectionConverter))]
        [System.ComponentModel.Editor(typeof (ObroVik.MSO.OBDELIXRibbonCollectionEditor), typeof (System.Drawing.Design.UITypeEditor))]
        public OBDELIXRibbonControlCollection Controls 
        {
            get
            {
                return this.controls;
            }
            // Assigning a new collection does not dispose the previous one. Only the collection
            // held at disposal time is disposed.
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
            // The menu has controls but no dropdown items. Null is returned, not an empty
            // collection.
            return null;
        }

        /// <summary>
        /// Gets the XML element name of the Ribbon Office menu.
        /// </summary>
        /// <returns>A string value.</returns>
        protected override string  GetXmlType()
        {
            return "officeMenu";
        }

        /// <summary>
        /// Gets a collection of the Ribbon Office menu XML attributes.
        /// </summary>
        protected override System.Collections.SortedList GetAttributes()
        {
            // The officeMenu element is always written with no attributes, so Ribbons and other
            // values are not emitted on it.
            return new System.Collections.SortedList();
        }

        /// <summary>
        /// Gets the root control that this custom control instance belongs to.
        /// </summary>
        /// <returns>A root OBDELIXRibbonCustomControl instance</returns>
        protected override ObroVik.MSO.OBDELIXRibbonCustomControl GetRoot()
        {
            // The Office menu is its own root. Controls inside it resolve their root to this
            // instance.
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
