using System;
using System.ComponentModel;
using System.Collections;
using System.Runtime.InteropServices;
using ObroVik.MSO;

namespace ObroVik.MSO
{
	/// <summary>
	/// Ribbon check box control
	/// </summary>
	[
	ComVisible(false),
	ToolboxItem(false),
	DesignTimeVisible(false)
	]
	public class OBDELIXRibbonCheckBox : OBDELIXRibbonCustomControl 
	{
		#region Events
		/// <summary>
		/// Represents the method that will handle the OnClick event
		/// </summary>
		[Description("Occurs when the user clicks the control.")]
		public event OBDELIXRibbonOnAction_EventHandler OnClick;
		#endregion Events

		#region Component Designer generated code
		/// <summary>
		/// Set once on the first disposing call; it has no other effect in this class, and the base
		/// Dispose still runs on every call.
		/// </summary>
		private bool disposed = false;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Guards against re-entry: while an OnClick handler is running, a nested click callback
		/// for this check box is dropped rather than queued.
		/// </summary>
		private bool inUse = false;

		/// <summary>
		/// Constructor
		/// </summary>
		public OBDELIXRibbonCheckBox(System.ComponentModel.IContainer container)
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
		public OBDELIXRibbonCheckBox()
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
			// The flag changes only on an explicit dispose; a finalizer call (disposing false)
			// leaves it as it is and goes straight to the base class.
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
			get{return this.AsRibbon.Caption;}
			set{this.AsRibbon.Caption = value;}
		}
		/// <summary>
		/// Returns or sets a string value holding a description of the control
		/// </summary>
		[BrowsableAttribute(true)]
		[Description("The description of the control.")]
		[DefaultValue("")]
		public  string Description
		{
			get{return this.AsRibbon.Description;}
			set{this.AsRibbon.Description = value;}
		}
		/// <summary>
		/// Returns or sets a value indicating whether the control is pressed
		/// </summary>
		[BrowsableAttribute(true)]
		[Description("True if the control is pressed.")]
		[DefaultValue(false)]
		public bool Pressed
		{
			get{return this.AsRibbon.Pressed;}
			set{this.AsRibbon.Pressed = value;}
		}
		/// <summary>
		/// Returns or sets a value indicating whether the control is enabled
		/// </summary>
		[BrowsableAttribute(true)]
		[Description("True if the control is enabled.")]
		[DefaultValue(true)]
		public bool Enabled
		{
			get{return this.AsRibbon.Enabled;}
			set{this.AsRibbon.Enabled = value;}
		}
		/// <summary>
		/// Returns or sets a value indicating whether the control is visible
		/// </summary>
		[BrowsableAttribute(true)]
		[Description("True if the control is visible.")]
		[DefaultValue(true)]
		public bool Visible
		{
			get{return this.AsRibbon.Visible;}
			set{this.AsRibbon.Visible = value;}
		}
		/// <summary>
		/// Returns or sets a string value holding the control's screen tip
		/// </summary>
		[BrowsableAttribute(true)]
		[Description("The text string shown when the user moves the mouse pointer over the control.")]
		[DefaultValue("")]
		public string SuperTip
		{
			get{return this.AsRibbon.SuperTip;}
			set{this.AsRibbon.SuperTip = value;}
		}
		/// <summary>
		/// Returns or sets a string value holding the control's screen tip
		/// </summary>
		[BrowsableAttribute(true)]
		[Description("The text string shown when the user moves the mouse pointer over the control.")]
		[DefaultValue("")]
		public string ScreenTip
		{
			get{return this.AsRibbon.ScreenTip;}
			set{this.AsRibbon.ScreenTip = value;}
		}
		/// <summary>
		/// Returns or sets a string value indicating the key or key combination to be used to access the control
		/// </summary>
		[BrowsableAttribute(true)]
		[Description("Returns or sets a string value indicating the key or key combination to be pressed on the keyboard in order to access the control.")]
		[DefaultValue("")]
		public string KeyTip
		{
			get{return this.AsRibbon.KeyTip;}
			set{this.AsRibbon.KeyTip = value;}
		}

		#endregion Properties

		#region XML generation
		/// <summary>
		/// A check box that names a built-in control through IdMso is written as a generic
		/// "control" element, so the built-in definition is reused instead of declaring a new check
		/// box.
		/// </summary>
		protected override string GetXmlType()
		{
			if(this.IdMso != string.Empty)
				return "control";
			return "checkBox";
		}
		#endregion XML generation
		#region Callbacks processing
		/// <summary>
		/// Forwards the ribbon's onAction call to OnClick with the control and its new pressed
		/// state. Nothing happens when no handler is attached or a handler is already running.
		/// </summary>
		protected override void DoInternalAction(OBDELIXRibbonOnActionEventArgs e)
		{
			if(this.OnClick != null && this.inUse == false)
			{
				// Set before the call and cleared in finally, so a handler that throws cannot
				// leave the check box blocked for later clicks.
				this.inUse = true;
				try
				{
					this.OnClick(this, e.Control, e.Pressed);
				}
				catch(Exception exception)
				{
					// Handler exceptions are wrapped and reported through the module's error path
					// instead of being thrown back into the host's callback.
					this.AsRibbon.OBDELIXModule.DoError(this, OBDELIXExternalException.Wrap(exception));
				}
				finally
				{
					this.inUse = false;
				}
			}
		}
		/// <summary>
		/// Builds the attribute set for the ribbon markup. A SortedList keeps the attribute names
		/// in sorted order, so the output does not depend on the order they are added.
		/// </summary>
		protected override SortedList GetAttributes()
		{
			SortedList res = new SortedList();
			IADXRibbonComponent owner = this.AsRibbon;
			if(this.IdMso != string.Empty)
			{
				res["idMso"] = owner.IdMso;
				// If the parent is itself a built-in control, only idMso is written, and neither
				// the other attributes nor the insert position are added.
				if(this.AsRibbon.Collection.Owner.AsRibbon.IdMso != string.Empty)
					return res;
				// For a built-in control the values are written as static attributes, and empty
				// strings are skipped so the built-in defaults stay in place. Enabled is always
				// written.
				if(owner.KeyTip != string.Empty)
					res["keytip"] = owner.KeyTip;
				if(owner.Caption != string.Empty)
					res["label"] = owner.Caption;
				if(owner.SuperTip != string.Empty)
					res["supertip"] = owner.SuperTip;
				if(owner.ScreenTip != string.Empty)
					res["screentip"] = owner.ScreenTip;
				res["enabled"] = owner.Enabled?"true":"false";
				if(owner.Description != string.Empty) 
					res["description"] = owner.Description;
			}
			else
			{
				// With a module namespace set, the id is qualified under the "default" prefix as
				// idQ; otherwise the plain id is used. For example, Id "cb1" becomes idQ
				// "default:cb1".
				if(owner.OBDELIXModule.Namespace != string.Empty)
					res["idQ"] = "default:" + owner.Id;
				else
					res["id"] = owner.Id;
				
				// Custom check boxes get every value through a named callback, so the host asks
				// for them at runtime; these names have to match the add-in's callback methods.
				res["getKeytip"] = "getKeytip_Callback";
				res["getLabel"] = "getLabel_Callback";
				res["getSupertip"] = "getSuperTip_Callback";
				res["getScreentip"] = "getScreenTip_Callback";
				res["getEnabled"] = "getEnabled_Callback";
				res["getDescription"] = "getDescription_Callback";
				res["getPressed"] = "getPressed_Callback";
				res["onAction"] = "onActionState_Callback";
			}
			// Only the first non-empty position is written, in this priority: after a built-in
			// control, after a custom one, before a built-in one, then before a custom one.
			if(owner.InsertAfterIdMso != string.Empty) 
				res["insertAfterMso"] = owner.InsertAfterIdMso;
			else if(owner.InsertAfterId != string.Empty) 
				res["insertAfterQ"] = owner.InsertAfterId;
			else if(owner.InsertBeforeIdMso != string.Empty) 
				res["insertBeforeMso"] = owner.InsertBeforeIdMso;
			else if(owner.InsertBeforeId != string.Empty) 
				res["insertBeforeQ"] = owner.InsertBeforeId;
			// Added for every check box that gets past the early return above, so visibility is
			// resolved at runtime for both built-in and custom check boxes.
			res["getVisible"] = "getVisible_Callback";
			return res;
		}
		#endregion
		#region Collections stuff
		protected override OBDELIXRibbonCustomControl GetRoot()
		{
			return this.AsRibbon.Collection.Owner.AsRibbon.Root;
		}
		#endregion
		#region CustomControl holding 
		/// <summary>
		/// A check box holds no child controls or items, so both collections are null.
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
