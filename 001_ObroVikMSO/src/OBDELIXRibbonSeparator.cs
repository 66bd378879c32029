using System.ComponentModel;
using System.Collections;
using System.Runtime.InteropServices;
using ObroVik.MSO;

namespace ObroVik.MSO
{
	/// <summary>
	/// Ribbon separator control
	/// </summary>
	[
	ComVisible(false),
	ToolboxItem(false),
	DesignTimeVisible(false)
	]
	public class OBDELIXRibbonSeparator : OBDELIXRibbonCustomControl 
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
		public OBDELIXRibbonSeparator(System.ComponentModel.IContainer container)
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
		public OBDELIXRibbonSeparator()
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
        /// Returns or sets a string value identifying an existing Ribbon control after which the separator will be inserted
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
        /// Returns or sets a string value identifying an existing Ribbon control after which the separator will be inserted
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
        /// Returns or sets a string value identifying an existing Ribbon control before which the separator will be inserted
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
        /// Returns or sets a string value identifying an existing Ribbon control before which the separator will be inserted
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
		#endregion Properties

		#region XML generation
		protected override string GetXmlType()
		{
			// A separator is always a "separator" element. It has no IdMso property, so it cannot
			// refer to a built-in control.
			return "separator";
		}
        /// <summary>
        /// A separator has no text, state or callbacks; only its id and an optional position are
        /// written. No getVisible attribute is added, unlike the check box and label.
        /// </summary>
        protected override SortedList GetAttributes()
        {
			SortedList res = new SortedList();
			IADXRibbonComponent owner = this.AsRibbon;
			// With a module namespace the id becomes idQ "default:" plus Id, for example
			// "default:sep1"; otherwise it is written as a plain id.
			if(owner.OBDELIXModule.Namespace != string.Empty)
				res["idQ"] = "default:" + owner.Id;
			else
				res["id"] = owner.Id;
 
			// At most one insert attribute is written, with the after-built-in position taking
			// priority and before-custom checked last.
			if(owner.InsertAfterIdMso != string.Empty) 
				res["insertAfterMso"] = owner.InsertAfterIdMso;
			else if(owner.InsertAfterId != string.Empty) 
				res["insertAfterQ"] = owner.InsertAfterId;
			else if(owner.InsertBeforeIdMso != string.Empty) 
				res["insertBeforeMso"] = owner.InsertBeforeIdMso;
			else if(owner.InsertBeforeId != string.Empty) 
				res["insertBeforeQ"] = owner.InsertBeforeId;
            return res;
        }
		#endregion XML generation
		#region Collections stuff
		/// <summary>
		/// Resolves the root through the parent collection's owner; the separator must already
		/// belong to a collection.
		/// </summary>
		protected override OBDELIXRibbonCustomControl GetRoot()
		{
			return this.AsRibbon.Collection.Owner.AsRibbon.Root;
		}
		#endregion
		#region CustomControl holding 
        /// <summary>
        /// A separator never contains child controls or items.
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
