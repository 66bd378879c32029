using System.ComponentModel;
using System.Collections;
using System.Runtime.InteropServices;
using ObroVik.MSO;

namespace ObroVik.MSO
{
	/// <summary>
	/// Ribbon label control
	/// </summary>
	[
	ComVisible(false),
	ToolboxItem(false),
	DesignTimeVisible(false)
	]
	public class OBDELIXRibbonLabel : OBDELIXRibbonCustomControl 
	{
		#region Component Designer generated code
		/// <summary>
		/// Set once on the first disposing call and not used elsewhere in this class.
		/// </summary>
		private bool disposed = false;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Constructor
		/// </summary>
		public OBDELIXRibbonLabel(System.ComponentModel.IContainer container)
		{
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
			container.Add(this);
			InitializeComponent();
		}
		/// <summary>
		/// Constructor
		/// </summary>
		public OBDELIXRibbonLabel()
		{
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
			InitializeComponent();			
		}


		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing && !this.disposed)
				this.disposed = true;
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
		}
		#endregion


		#endregion Component Designer generated code
		#region Properties
		/// <summary>
		/// Returns or sets a value indicating the Ribbon types for which the Ribbon control will be shown
		/// </summary>
		[BrowsableAttribute(true)]
		[EditorAttribute(typeof(OBDELIXRibbonsEditor),typeof(System.Drawing.Design.UITypeEditor))]
		[TypeConverter(typeof(OBDELIXRibbonsConvertor))]
		[Description("Ribbon types for which the Ribbon control will be shown.")]
		[DefaultValue(OBDELIXRibbons.msrOutlookMailRead | OBDELIXRibbons.msrOutlookMailCompose | OBDELIXRibbons.msrExcelWorkbook | OBDELIXRibbons.msrWordDocument | OBDELIXRibbons.msrAccessDatabase | OBDELIXRibbons.msrPowerPointPresentation)]
        public OBDELIXRibbons Ribbons
		{
			get{return this.AsRibbon.Ribbons;}
			set{this.AsRibbon.Ribbons = value;}
		}
		/// <summary>
		/// Returns or sets a string value indicating the custom Ribbon control Id
		/// </summary>
		[BrowsableAttribute(true)]
		[Description("A string value representing the control's Id.")]
		[DefaultValue("")]
		public  string Id
		{
			get{return this.AsRibbon.Id;}
			set{this.AsRibbon.Id = value;}
		}
		/// <summary>
		/// Returns or sets a string value indicating the id of a built-in Ribbon control
		/// </summary>
		[BrowsableAttribute(true)]
		[Description("A string value representing the Id of a built-in Ribbon control.")]
		[DefaultValue("")]
		public  string IdMso
		{
			get{return this.AsRibbon.IdMso;}
			set{this.AsRibbon.IdMso = value;}
		}
        /// <summary>
        /// Returns or sets a string value identifying an existing Ribbon control after which the predefined control will be inserted
        /// </summary>
        [BrowsableAttribute(true)]
        [RefreshProperties(RefreshProperties.All)]
        [Description("The control will be inserted after a built-in Ribbon control identified by the IdMso specified in this property.")]
        [DefaultValue("")]
        public  string InsertAfterIdMso
        {
            get { return this.AsRibbon.InsertAfterIdMso; }
            set { this.AsRibbon.InsertAfterIdMso = value; }
        }
        /// <summary>
        /// Returns or sets a string value identifying an existing Ribbon control after which the predefined control will be inserted
        /// </summary>
        [BrowsableAttribute(true)]
        [RefreshProperties(RefreshProperties.All)]
        [Description("The control will be inserted after a custom Ribbon control identified by the Id specified in this property.")]
        [DefaultValue("")]
        public  string InsertAfterId
        {
            get { return this.AsRibbon.InsertAfterId; }
            set { this.AsRibbon.InsertAfterId = value; }
        }
        /// <summary>
        /// Returns or sets a string value identifying an existing Ribbon control before which the predefined control will be inserted
        /// </summary>
        [BrowsableAttribute(true)]
        [RefreshProperties(RefreshProperties.All)]
        [Description("The control will be inserted before a built-in Ribbon control identified by the IdMso specified in this property.")]
        [DefaultValue("")]
        public  string InsertBeforeIdMso
        {
            get { return this.AsRibbon.InsertBeforeIdMso; }
            set { this.AsRibbon.InsertBeforeIdMso = value; }
        }
        /// <summary>
        /// Returns or sets a string value identifying an existing Ribbon control before which the predefined control will be inserted
        /// </summary>
        [BrowsableAttribute(true)]
        [RefreshProperties(RefreshProperties.All)]
        [Description("The control will be inserted before a custom Ribbon control identified by the Id specified in this property.")]
        [DefaultValue("")]
        public  string InsertBeforeId
        {
            get { return this.AsRibbon.InsertBeforeId; }
            set { this.AsRibbon.InsertBeforeId = value; }
        }
        /// <summary>
        /// Returns or sets a string value containing the control's caption
        /// </summary>
        [BrowsableAttribute(true)]
        [Description("The caption string of the control.")]
        [DefaultValue("")]
        public string Caption
        {
            get { return this.AsRibbon.Caption; }
            set { this.AsRibbon.Caption = value; }
        }
        /// <summary>
        /// Returns or sets a value indicating whether the caption is visible
        /// </summary>
        [BrowsableAttribute(true)]
        [Description("True if the caption is visible.")]
        [DefaultValue(true)]
        public bool ShowCaption
        {
            get { return this.AsRibbon.ShowCaption; }
            set { this.AsRibbon.ShowCaption = value; }
        }
        /// <summary>
        /// Returns or sets a value indicating whether the control is enabled
        /// </summary>
        [BrowsableAttribute(true)]
        [Description("True if the control is enabled.")]
        [DefaultValue(true)]
        public bool Enabled
        {
            get { return this.AsRibbon.Enabled; }
            set { this.AsRibbon.Enabled = value; }
        }
        /// <summary>
        /// Returns or sets a value indicating whether the control is visible
        /// </summary>
        [BrowsableAttribute(true)]
        [Description("True if the control is visible.")]
        [DefaultValue(true)]
        public bool Visible
        {
            get { return this.AsRibbon.Visible; }
            set { this.AsRibbon.Visible = value; }
        }
        /// <summary>
        /// Returns or sets a string value holding the control's screen tip
        /// </summary>
        [BrowsableAttribute(true)]
        [Description("The text string shown when the user moves the mouse pointer over the control.")]
        [DefaultValue("")]
        public string SuperTip
        {
            get { return this.AsRibbon.SuperTip; }
            set { this.AsRibbon.SuperTip = value; }
        }
        /// <summary>
        /// Returns or sets a string value holding the control's screen tip
        /// </summary>
        [BrowsableAttribute(true)]
        [Description("The text string shown when the user moves the mouse pointer over the control.")]
        [DefaultValue("")]
        public string ScreenTip
        {
            get { return this.AsRibbon.ScreenTip; }
            set { this.AsRibbon.ScreenTip = value; }
        }
		#endregion Properties

		#region XML generation
		/// <summary>
		/// A label that refers to a built-in control through IdMso is written as "control";
		/// otherwise it is a "labelControl" element.
		/// </summary>
		protected override string GetXmlType()
		{
			if(this.IdMso != string.Empty)
				return "control";
			return "labelControl";
		}
		#endregion XML generation
        /// <summary>
        /// Builds the label's markup attributes, in the same sorted form as the other ribbon
        /// controls.
        /// </summary>
        protected override SortedList GetAttributes()
        {
			SortedList res = new SortedList();
			IADXRibbonComponent owner = this.AsRibbon;
			if(this.IdMso != string.Empty)
			{
				res["idMso"] = owner.IdMso;
				// When the parent is a built-in control, the label carries only its idMso and no
				// position or visibility.
				if(this.AsRibbon.Collection.Owner.AsRibbon.IdMso != string.Empty)
					return res;
				// For a built-in label, empty text values are left out, while showLabel and
				// enabled are always written as "true" or "false".
				if(owner.Caption != string.Empty)
					res["label"] = owner.Caption;
				if(owner.SuperTip != string.Empty)
					res["supertip"] = owner.SuperTip;
				if(owner.ScreenTip != string.Empty)
					res["screentip"] = owner.ScreenTip;
				res["showLabel"] = owner.ShowCaption?"true":"false";
				res["enabled"] = owner.Enabled?"true":"false";
			}
			else
			{
				// Qualifies the id with the "default" prefix when the module has a namespace, so
				// Id "lbl1" becomes "default:lbl1".
				if(owner.OBDELIXModule.Namespace != string.Empty)
					res["idQ"] = "default:" + owner.Id;
				else
					res["id"] = owner.Id;
 
				// Custom labels take their text and state from runtime callbacks; a label has no
				// keytip, description or pressed callback.
				res["getLabel"] = "getLabel_Callback";
				res["getSupertip"] = "getSuperTip_Callback";
				res["getScreentip"] = "getScreenTip_Callback";
				res["getShowLabel"] = "getShowLabel_Callback";
				res["getEnabled"] = "getEnabled_Callback";
			}

			// At most one position attribute is written, checked in the order after-built-in,
			// after-custom, before-built-in, before-custom.
			if(owner.InsertAfterIdMso != string.Empty) 
				res["insertAfterMso"] = owner.InsertAfterIdMso;
			else if(owner.InsertAfterId != string.Empty) 
				res["insertAfterQ"] = owner.InsertAfterId;
			else if(owner.InsertBeforeIdMso != string.Empty) 
				res["insertBeforeMso"] = owner.InsertBeforeIdMso;
			else if(owner.InsertBeforeId != string.Empty) 
				res["insertBeforeQ"] = owner.InsertBeforeId;
			res["getVisible"] = "getVisible_Callback";
            return res;
        }

		#region Collections stuff
		/// <summary>
		/// The root is taken from the parent collection's owner, so this throws if the label has
		/// not been added to a collection.
		/// </summary>
		protected override OBDELIXRibbonCustomControl GetRoot()
		{
			return this.AsRibbon.Collection.Owner.AsRibbon.Root;
		}
		#endregion
		#region CustomControl holding 
        /// <summary>
        /// A label holds no child controls or items.
        /// </summary>
        protected override OBDELIXRibbonControlCollection GetControls()
        {
            return null;
        }
        #endregion
        #region Items holding

        protected override OBDELIXRibbonControlCollection GetItems()
        {
            return null;
        }
        #endregion
        
    }
}
