using System;
using System.Windows.Forms;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Runtime.InteropServices;
using System.Drawing.Imaging;
using System.Drawing.Design;

namespace ObroVik.MSO
{
	/// <summary>
	/// Class implementing the button in the ribbon.
	/// </summary>
	[ComVisible(false), ToolboxItem(false), DesignTimeVisible(false)]
	public class OBDELIXRibbonButton : OBDELIXRibbonCustomControl
	{
		/// <summary>
		/// Occurs when the user clicks the button.
		/// </summary>
		[Description("Occurs when the user clicks the button.")]
		public event OBDELIXRibbonOnAction_EventHandler OnClick;

		/// <summary>
		/// Inits the element
		/// </summary>
		/// <param name="container">Container for the ribbon button.</param>
		public OBDELIXRibbonButton(IContainer container)
		{
			// The button registers with the container before initializing, so the container owns
			// its disposal.
			container.Add(this);
			InitializeComponent();
		}

		/// <summary>
		/// Inits the element.
		/// </summary>
		public OBDELIXRibbonButton(){
			InitializeComponent();
		}

		/// <summary>
		/// Releases the resources used by the OBDELIXRibbonButton, optionally releasing the managed resources.
		/// </summary>
		/// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
		protected override void Dispose(bool disposing)
		{
			// The button owns no children; the flag only guards against a repeated dispose, and
			// the base class always runs.
			if (disposing && !disposed)
			{
				this.disposed = true;
			}
			base.Dispose(disposing);
		}

		#region Designer generated code
		private void InitializeComponent() {
			this.components = new System.ComponentModel.Container();
		}
		#endregion

		#region Variables

		private bool disposed = false;
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Flag preventing recursive calls of the OnClick event
		/// </summary>
		private bool inUse = false;
		#endregion
		#region Properties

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
		/// Specifies the index of an image in an Imagelist that supplies images for the control.
		/// </summary>
		[DefaultValue(-1), Browsable(true), RefreshProperties(RefreshProperties.All), Description("Specifies the index of an image in an Imagelist that supplies images for the control."), Editor(typeof(OBDELIXImageIndexEditor), typeof(UITypeEditor)), TypeConverter(typeof(AdvancedImageIndexConverter))]
		public int Image {
			get {return AsRibbon.Image;}
			set {AsRibbon.Image = value;}
		}

		/// <summary>
		/// Returns or sets the button image color to be transparent when the bitmap is drawn.
		/// </summary>
		[Browsable(true), Description("Returns or sets the button image color to be transparent when the bitmap is drawn.")]
		public System.Drawing.Color ImageTransparentColor {
			get {return AsRibbon.ImageTransparentColor;}
			set {AsRibbon.ImageTransparentColor = value;}
		}

		/// <summary>
		/// The ImageList component providing images for the control.
		/// </summary>
		[DefaultValue(null), Browsable(true), RefreshProperties(RefreshProperties.All), Description("The ImageList component providing images for the control.")]
		public ImageList ImageList {
			get {return AsRibbon.ImageList;}
			set {AsRibbon.ImageList = value;}
		}

		/// <summary>
		/// The Id of a built-in image.
		/// </summary>
		[DefaultValue(""), Browsable(true), RefreshProperties(RefreshProperties.All), Description("The Id of a built-in image.")]
		public string ImageMso {
			get {return AsRibbon.ImageMso;}
			set {AsRibbon.ImageMso = value;}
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
		/// The caption string of the control.
		/// </summary>
		[DefaultValue(""), Browsable(true), Description("The caption string of the control.")]
		public string Caption {
			get {return AsRibbon.Caption;}
			set {AsRibbon.Caption = value;}
		}

		/// <summary>
		/// True if the caption is visible.
		/// </summary>
		[DefaultValue(true), Browsable(true), Description("True if the caption is visible.")]
		public bool ShowCaption {
			get {return AsRibbon.ShowCaption;}
			set {AsRibbon.ShowCaption = value;}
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
		/// The description of the control.
		/// </summary>
		[DefaultValue(""), Browsable(true), Description("The description of the control.")]
		public string Description {
			get {return AsRibbon.Description;}
			set {AsRibbon.Description = value;}
		}

		/// <summary>
		/// Returns or sets the size of the control.
		/// </summary>
		[DefaultValue(OBDELIXRibbonXControlSize.Regular), Browsable(true), Description("Returns or sets the size of the control.")]
		public OBDELIXRibbonXControlSize Size {
			get {return AsRibbon.Size;}
			set {AsRibbon.Size = value;}
		}

		/// <summary>
		/// True if the control is enabled.
		/// </summary>
		[DefaultValue(true), Browsable(true), Description("True if the control is enabled.")]
		public bool Enabled {
			get {return AsRibbon.Enabled;}
			set {AsRibbon.Enabled = value;}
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

		/// <summary>
		/// Specifies if the control is a ToggleButton control.
		/// </summary>
		[DefaultValue(false), Browsable(true), Description("Specifies if the control is a ToggleButton control.")]
		public bool ToggleButton {
			get {return toggleButton;}
			set {toggleButton = value;}
		}

		/// <summary>
		/// True if the control is pressed.
		/// </summary>
		[DefaultValue(false), Browsable(true), Description("True if the control is pressed.")]
		public bool Pressed {
			get {return AsRibbon.Pressed;}
			set {AsRibbon.Pressed = value;}
		}

		/// <summary>
		/// Decides whether a button that refers to a built-in control by IdMso is written as a
		/// generic control element.
		/// </summary>
		private OBDELIXParseMsoXmlTypeAs parseMsoXmlTypeAs = OBDELIXParseMsoXmlTypeAs.pxtDefault;
		[DefaultValue(OBDELIXParseMsoXmlTypeAs.pxtDefault), Browsable(true), Description("")]
		public OBDELIXParseMsoXmlTypeAs ParseMsoXmlTypeAs {
			get {return this.parseMsoXmlTypeAs;}
			set {this.parseMsoXmlTypeAs = value;}
		}
		#endregion

		#region Variables

		private bool toggleButton = false;
		#endregion
		#region Methods
		/// <summary>
		/// Chooses the XML element name for the button.
		/// </summary>
		protected override string GetXmlType() {
			if(IdMso != String.Empty) {
				// For a built-in control, pxtControl takes priority over the toggle flag.
				if(parseMsoXmlTypeAs == OBDELIXParseMsoXmlTypeAs.pxtControl) {
					return "control";
				} else if(toggleButton) {
					return "toggleButton";
				} else {
					return "button";
				}
			} else if (AsRibbon.Collection != null) {
				// Under the quick access toolbar or inside a custom drop-down the button is always
				// written as a plain button, ignoring ToggleButton.
				if (GetRoot() is OBDELIXRibbonQuickAccessToolbar || AsRibbon.Collection.Owner is OBDELIXRibbonCustomDropDown) {
					return "button";
				} else if (this.toggleButton) {
					return "toggleButton";
				} else {
					return "button";
				}
			} else {
				// A button not yet placed in a collection falls back to the toggle flag alone.
				return toggleButton? "toggleButton" : "button";
			}
		}

		/// <summary>
		/// Raises OnClick at most once at a time; with no handler attached, nothing happens.
		/// </summary>
		protected override void DoInternalAction(OBDELIXRibbonOnActionEventArgs e)
		{
			if((OnClick != null) && (!inUse))
			{
				inUse = true;
				try
				{
					OnClick(this, e.Control, e.Pressed);
				}
				catch(Exception ex)
				{
					AsRibbon.OBDELIXModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
				finally
				{
					// Cleared in finally so one failing handler does not block every later click.
					inUse = false;
				}
			}
		}

		/// <summary>
		/// Builds the ribbon XML attributes for the button; SortedList keeps attribute names in
		/// alphabetical order.
		/// </summary>
		protected override System.Collections.SortedList GetAttributes() {
			SortedList r = new SortedList();
			IADXRibbonComponent ribbon = AsRibbon;
			if(IdMso != String.Empty) {
				r["idMso"] = ribbon.IdMso;
				// When the owning control is itself built-in, the button writes only its idMso and
				// skips label, tips, placement and image attributes because of this early return.
				if(AsRibbon.Collection.Owner.AsRibbon.IdMso != String.Empty) {
					return r;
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

				// A built-in button gets static showLabel and enabled values, so changes after the
				// XML is produced are not reflected.
				r["showLabel"] = ribbon.ShowCaption? "true": "false";
				r["enabled"] = ribbon.Enabled? "true": "false";
				if(ribbon.Description != String.Empty) {
					r["description"] = ribbon.Description;
				}

			} else {
				// With a module namespace the id is qualified, for example Id "btn1" becomes idQ
				// "default:btn1".
				if(ribbon.OBDELIXModule.Namespace != String.Empty) {
					r["idQ"] = "default:" + ribbon.Id;
				} else {
					r["id"] = ribbon.Id;
				}

				// The image callback is wired only when a valid image list index is set; -1 is the
				// default and means none.
				if(this.Image >= 0) {
					r["getImage"] = "getImage_Callback";
				}

				r["getKeytip"] = "getKeytip_Callback";
				r["getLabel"] = "getLabel_Callback";
				r["getSupertip"] = "getSuperTip_Callback";
				r["getScreentip"] = "getScreenTip_Callback";

				r["getShowLabel"] = "getShowLabel_Callback";
				r["getEnabled"] = "getEnabled_Callback";
				// Under the quick access toolbar, a drop-down or a gallery the button never gets
				// the pressed state, even when ToggleButton is true.
				if(GetRoot() is OBDELIXRibbonQuickAccessToolbar || AsRibbon.Collection.Owner is OBDELIXRibbonDropDown 
					|| AsRibbon.Collection.Owner is OBDELIXRibbonGallery) {
					r["onAction"] = "onActionCommon_Callback";
				} else if (this.toggleButton) {
					// A toggle button reports its state through getPressed and receives clicks
					// through the state-aware action callback.
					r["getPressed"] = "getPressed_Callback";
					r["onAction"] = "onActionState_Callback";
				} else {
					r["onAction"] = "onActionCommon_Callback";
				}

				r["getDescription"] = "getDescription_Callback";
			}

			
			// Only the first non-empty placement is written, checked in the order after-Mso,
			// after-Id, before-Mso, before-Id.
			if(ribbon.InsertAfterIdMso != String.Empty) {
				r["insertAfterMso"] = ribbon.InsertAfterIdMso;
			} else if(ribbon.InsertAfterId != String.Empty) {
				r["insertAfterQ"] = ribbon.InsertAfterId;
			} else if(ribbon.InsertBeforeIdMso != String.Empty) {
				r["insertBeforeMso"] = ribbon.InsertBeforeIdMso;
			} else if(ribbon.InsertBeforeId != String.Empty) {
				r["insertBeforeQ"] = ribbon.InsertBeforeId;
			} 

			if(ribbon.ImageMso != String.Empty) {
				r["imageMso"] = ribbon.ImageMso;
			} 

			// showImage is "true" when either a built-in image Id or an image index is set.
			if(this.ImageMso != String.Empty || this.Image >= 0) {
				r["showImage"] = "true";
			} else {
				r["showImage"] = "false";
			}

			// The size callback is omitted inside drop-downs, menus, split buttons and button
			// groups, and under the quick access toolbar or Office menu.
			if(!(ribbon.Collection.Owner is OBDELIXRibbonCustomDropDown))
				if(!(ribbon.Collection.Owner is OBDELIXRibbonMenu))
					if(!(ribbon.Collection.Owner is OBDELIXRibbonSplitButton)) 
						if(!(ribbon.Collection.Owner is OBDELIXRibbonButtonGroup))
							if(!(GetRoot() is OBDELIXRibbonQuickAccessToolbar))
								if(!(GetRoot() is OBDELIXRibbonOfficeMenu))
									r["getSize"] = "getSize_Callback";
			// Inside a split button the button gets no visibility callback.
			if(!(ribbon.Collection.Owner is OBDELIXRibbonSplitButton))
				r["getVisible"] = "getVisible_Callback";

			return r;
		}

		/// <summary>
		/// Assumes the button sits in a collection with an owner; GetAttributes and GetXmlType both
		/// call this.
		/// </summary>
		protected override OBDELIXRibbonCustomControl GetRoot() {return this.AsRibbon.Collection.Owner.AsRibbon.Root;}

		protected override OBDELIXRibbonControlCollection GetControls() {return null;}

		protected override OBDELIXRibbonControlCollection GetItems() {return null;}
		#endregion
	}
}
