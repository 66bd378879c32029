using System;
using System.Windows.Forms;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Runtime.InteropServices;
using System.Drawing.Design;

namespace ObroVik.MSO
{
	/// <summary>
	/// Class implementing the group in the ribbon.
	/// </summary>
	[ComVisible(false), ToolboxItem(false), DesignTimeVisible(false)]
	public class OBDELIXRibbonGroup : OBDELIXRibbonCustomControl
	{
		/// <summary>
		/// Inits the element.
		/// </summary>
		/// <param name="container">Container for the ribbon group.</param>
		public OBDELIXRibbonGroup(IContainer container)
		{
			// The group registers with the container before building its child collection, so the
			// container owns its disposal from the start.
			container.Add(this);
			InitializeComponent();
		}

		/// <summary>
		/// Inits the element.
		/// </summary>
		public OBDELIXRibbonGroup() {
			InitializeComponent();
		}

		/// <summary>
		/// Releases the resources used by the OBDELIXRibbonGroup, optionally releasing the managed resources.
		/// </summary>
		/// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
		protected override void Dispose(bool disposing)
		{
			// The disposed flag makes a second Dispose call skip disposing the child collection
			// again, while the base class still runs every time.
			if (disposing && !disposed)
			{
				this.disposed = true;
				// The group owns its child collection, so disposing the group disposes every child
				// control in it.
				this.controls.Dispose();
			}
			base.Dispose(disposing);
		}

	    #region Designer generated code

		private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
			this.controls = new OBDELIXRibbonControlCollection(this, collectionRestricted);
		}
        #endregion
        #region Variables

		private bool shared = false;
		/// <summary>
		/// Passed to the child collection at construction and returned by GetControlsRestricted;
		/// changing it after InitializeComponent does not change the collection already built.
		/// </summary>
		private int collectionRestricted = 1000;
		private bool disposed = false;
		private System.ComponentModel.Container components = null;
		private OBDELIXRibbonControlCollection controls = null;

	    /// <summary>
	    /// Only these control types may be added to a group; the base class reads the list through
	    /// GetAllowedTypes.
	    /// </summary>
	    private Type[] allowedTypes = new Type[] {
			typeof(OBDELIXRibbonButton), typeof(OBDELIXRibbonCheckBox), typeof(OBDELIXRibbonLabel),
			typeof(OBDELIXRibbonSeparator), typeof(OBDELIXRibbonEditBox), typeof(OBDELIXRibbonComboBox),
			typeof(OBDELIXRibbonDropDown), typeof(OBDELIXRibbonGallery), typeof(OBDELIXRibbonDialogBoxLauncher),
			typeof(OBDELIXRibbonMenu), typeof(OBDELIXRibbonSplitButton), typeof(OBDELIXRibbonButtonGroup),
			typeof(OBDELIXRibbonBox)
		};
		#endregion

		#region Properties

		/// <summary>
		/// Specifies if the control belongs to the 'shared' namespace.
		/// </summary>
		[DefaultValue(false), Browsable(true), Description("Specifies if the control belongs to the 'shared' namespace.")]
		public bool Shared {
			get { return shared; }
			set { shared = value; }
		}

		/// <summary>
		/// Ribbon types for which the Ribbon control will be shown.
		/// </summary>
		[DefaultValue(OBDELIXRibbons.msrOutlookMailRead | OBDELIXRibbons.msrOutlookMailCompose | OBDELIXRibbons.msrExcelWorkbook | OBDELIXRibbons.msrWordDocument | OBDELIXRibbons.msrAccessDatabase | OBDELIXRibbons.msrPowerPointPresentation), Browsable(true), TypeConverter(typeof(OBDELIXRibbonsConvertor)), Description("Ribbon types for which the Ribbon control will be shown."), Editor(typeof(OBDELIXRibbonsEditor), typeof(UITypeEditor))]
		public OBDELIXRibbons Ribbons {
			get {return AsRibbon.Ribbons;}
			set {AsRibbon.Ribbons = value;} 
		}

		/// <summary>
		/// A string value representing the control's Id.
		/// </summary>
		[DefaultValue(""), Browsable(true), Description("A string value representing the control's Id.")]
		public string Id {
			get {return AsRibbon.Id;}
			set {AsRibbon.Id = value;}
		}

		/// <summary>
		/// A string value representing the Id of a built-in Ribbon control.
		/// </summary>
		[DefaultValue(""), Browsable(true), Description("A string value representing the Id of a built-in Ribbon control.")]
		public string IdMso {
			get {return AsRibbon.IdMso;}
			set {AsRibbon.IdMso = value;}
		}

		/// <summary>
		/// Controls of the ribbon group.
		/// </summary>
		[Browsable(false), Description("Controls of the ribbon group."), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public OBDELIXRibbonControlCollection Controls
		{
			get {return this.controls;}
			// Replacing the collection here leaves the old one undisposed, and Dispose then
			// disposes only the new one.
			set { this.controls = value; }
		}

		/// <summary>
		/// The control will be inserted after a built-in Ribbon control identified by the IdMso specified in this property.
		/// </summary>
		[DefaultValue(""), Browsable(true), RefreshProperties(RefreshProperties.All), Description("The control will be inserted after a built-in Ribbon control identified by the IdMso specified in this property.") ]
		public string InsertAfterIdMso {
			get {return AsRibbon.InsertAfterIdMso;}
			set {AsRibbon.InsertAfterIdMso = value;}
		}

		/// <summary>
		/// The control will be inserted after a custom Ribbon control identified by the Id specified in this property.
		/// </summary>
		[DefaultValue(""), Browsable(true), RefreshProperties(RefreshProperties.All), Description("The control will be inserted after a custom Ribbon control identified by the Id specified in this property.")]
		public string InsertAfterId {
			get {return AsRibbon.InsertAfterId;}
			set {AsRibbon.InsertAfterId = value;}
		}

		/// <summary>
		/// The control will be inserted before a built-in Ribbon control identified by the IdMso specified in this property.
		/// </summary>
		[DefaultValue(""), Browsable(true), RefreshProperties(RefreshProperties.All), Description("The control will be inserted before a built-in Ribbon control identified by the IdMso specified in this property.")]
		public string InsertBeforeIdMso {
			get {return AsRibbon.InsertBeforeIdMso;}
			set {AsRibbon.InsertBeforeIdMso = value;}
		}


		/// <summary>
		/// The control will be inserted before a custom Ribbon control identified by the Id specified in this property.
		/// </summary>
		[DefaultValue(""), Browsable(true), RefreshProperties(RefreshProperties.All), Description("The control will be inserted before a custom Ribbon control identified by the Id specified in this property.")]
		public string InsertBeforeId {
			get {return AsRibbon.InsertBeforeId;}
			set {AsRibbon.InsertBeforeId = value;}
		}

		/// <summary>
		/// True if the control is visible.
		/// </summary>
		[DefaultValue(true), Browsable(true), Description("True if the control is visible.")]
		public bool Visible {
			get {return AsRibbon.Visible;}
			set {AsRibbon.Visible = value;}
		}

		/// <summary>
		/// The caption string of the control.
		/// </summary>
		[DefaultValue(""), Browsable(true), Description("The caption string of the control.")]
		public string Caption {
			get {return AsRibbon.Caption;}
			set {AsRibbon.Caption = value;}
		}

		/// <summary>
		/// The text string shown when the user moves the mouse pointer over the control.
		/// </summary>
		[DefaultValue(""), Browsable(true), Description("The text string shown when the user moves the mouse pointer over the control.")]
		public string SuperTip {
			get {return AsRibbon.SuperTip;}
			set {AsRibbon.SuperTip = value;}
		}

		/// <summary>
		/// The text string shown when the user moves the mouse pointer over the control.
		/// </summary>
		[DefaultValue(""), Browsable(true), Description("The text string shown when the user moves the mouse pointer over the control.")]
		public string ScreenTip {
			get {return AsRibbon.ScreenTip;}
			set {AsRibbon.ScreenTip = value;}
		}

		/// <summary>
		/// Returns or sets a string value indicating the key or key combination to be pressed on the keyboard in order to access the control.
		/// </summary>
		[DefaultValue(""), Browsable(true), Description("Returns or sets a string value indicating the key or key combination to be pressed on the keyboard in order to access the control.")]
		public string KeyTip {
			get {return AsRibbon.KeyTip;}
			set {AsRibbon.KeyTip = value;}
		}
		#endregion

		#region Methods
		protected override OBDELIXRibbonControlCollection GetControls() {
			return this.controls;}

		/// <summary>
		/// A group has children in Controls only, never in Items.
		/// </summary>
		protected override OBDELIXRibbonControlCollection GetItems() {return null;}

		protected override string GetXmlType() {return "group";}

		/// <summary>
		/// Builds the ribbon XML attributes for the group; SortedList keeps attribute names in
		/// alphabetical order in the output.
		/// </summary>
		protected override System.Collections.SortedList GetAttributes() {
			SortedList r = new SortedList();
			IADXRibbonComponent ribbon = AsRibbon;
			// A shared group writes static values for visibility, label and tips instead of
			// callbacks, so they are fixed once the XML is produced.
			if(this.shared) {
				r["visible"] = ribbon.Visible ? "true" : "false";
				// With a module namespace the id is qualified, for example Id "grp1" becomes idQ
				// "shared:grp1"; without one the plain id is written.
				if(ribbon.OBDELIXModule.Namespace != String.Empty) {
					r["idQ"] = "shared:" + ribbon.Id;
				} else {
					r["id"] = ribbon.Id;
				}
				// Only the first non-empty placement is written, in the order after-Mso, after-Id,
				// before-Mso, before-Id; the others are ignored even when set.
				if(ribbon.InsertAfterIdMso != String.Empty) {
					r["insertAfterMso"] = ribbon.InsertAfterIdMso;
				} 
					else if(ribbon.InsertAfterId != String.Empty) {
						r["insertAfterQ"] = ribbon.InsertAfterId;
					}
						else if(ribbon.InsertBeforeIdMso != String.Empty) {
							r["insertBeforeMso"] = ribbon.InsertBeforeIdMso;
						}
							else if(ribbon.InsertBeforeId != String.Empty) {
								r["insertBeforeQ"] = ribbon.InsertBeforeId;
							}
				// Empty strings are left out rather than written as empty attributes.
				if(ribbon.KeyTip != String.Empty) {
					r["keytip"] = ribbon.KeyTip;
				} 
				if(ribbon.Caption != String.Empty) {
					r["label"] = ribbon.Caption;
				}
				if(ribbon.SuperTip != String.Empty) {
					r["supertip"] = ribbon.SuperTip;
				}
				if(ribbon.ScreenTip != String.Empty) {
					r["screentip"] = ribbon.ScreenTip;
				}
			} else {
				// A non-shared group always gets a visibility callback, even when it refers to a
				// built-in group through IdMso.
				r["getVisible"] = "getVisible_Callback";
				// A built-in group is referenced by idMso alone, with no placement, label or tip
				// attributes, because it already exists in the host ribbon.
				if(this.IdMso != String.Empty) {
					r["idMso"] = ribbon.IdMso;
				} else {
					if(ribbon.OBDELIXModule.Namespace != String.Empty) {
						r["idQ"] = "default:" + ribbon.Id;
					} else {
						r["id"] = ribbon.Id;
					}
				
					if(ribbon.InsertAfterIdMso != String.Empty) {
						r["insertAfterMso"] = ribbon.InsertAfterIdMso;
					} 
						else if(ribbon.InsertAfterId != String.Empty) {
							r["insertAfterQ"] = ribbon.InsertAfterId;
						}
							else if(ribbon.InsertBeforeIdMso != String.Empty) {
								r["insertBeforeMso"] = ribbon.InsertBeforeIdMso;
							}
								else if(ribbon.InsertBeforeId != String.Empty) {
									r["insertBeforeQ"] = ribbon.InsertBeforeId;
								}
					// A custom group resolves keytip, label and tips at run time through callbacks
					// rather than static values.
					r["getKeytip"] = "getKeytip_Callback";
					r["getLabel"] = "getLabel_Callback";
					r["getSupertip"] = "getSuperTip_Callback";
					r["getScreentip"] = "getScreenTip_Callback";
				}
			}
			return r;
		}

		/// <summary>
		/// The root is found through the owner of the collection this group sits in, so the group
		/// must belong to a collection with an owner before this is called.
		/// </summary>
		protected override OBDELIXRibbonCustomControl GetRoot() {return this.AsRibbon.Collection.Owner.AsRibbon.Root;}

		protected override int GetControlsRestricted()
		{
			return collectionRestricted;
		}

		protected override Type[] GetAllowedTypes()
		{
			return allowedTypes;
		}
        #endregion
	}
}
