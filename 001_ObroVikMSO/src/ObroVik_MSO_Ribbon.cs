namespace ObroVik.MSO
{
	#region OBDELIXRibbonComponent

	/// <summary>
	/// Represents the Custom UI Editor contextualTabs component.
	/// </summary>
	[System.Drawing.ToolboxBitmap(typeof(OBDELIXRibbonContextualTabs), "RibbonContextualTabs.bmp")]
	[System.ComponentModel.ToolboxItem(false)]
	[System.ComponentModel.DesignTimeVisible(true)]
	[System.Runtime.InteropServices.ComVisible(false)]
	public sealed class OBDELIXRibbonContextualTabs : OBDELIXRibbonCustomControl
	{
		#region Constructors and destructor

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="container">IContainer instance that encapsulates zero or more components in Visual Studio .NET. 
		/// Note: Add this container to your own realization of the IContainer to get design-time support in Visual Studio .NET.</param>
		public OBDELIXRibbonContextualTabs(System.ComponentModel.IContainer container)
		{
			//
			// Required for Windows.Forms Class Composition Designer support
			//
			container.Add(this);
			// Must run after container.Add so the component is already sited when the controls
			// collection is created.
			this.InitializeComponent();
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		public OBDELIXRibbonContextualTabs()
		{
			//
			// Required for Windows.Forms Class Composition Designer support
			//
			this.InitializeComponent();
		}


		/// <summary>
		/// The clean-up code is placed in the overridden Dispose method.
		/// </summary>
		/// <param name="disposing">A value indicating whether this method is called from the Dispose method or a destructor.</param>
		protected override void Dispose(bool disposing)
		{
			// The disposed flag keeps a repeated Dispose from disposing the controls collection
			// twice. The finalizer path skips it, because other managed objects may already be
			// finalized.
			if (disposing && !this.disposed)
			{
				this.disposed = true;

				// Disposing the controls collection.
				this.controls.Dispose();
			}
			base.Dispose(disposing);
		}


		/// <summary>
		/// Initializes the component.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();

			this.controls = new OBDELIXRibbonControlCollection(this);
		}

		#endregion

		#region Declarations.

		// Indicates whether the Dispose method was called.
		private bool disposed = false;

		// Required designer variable.
		private System.ComponentModel.Container components = null;

		private OBDELIXRibbonControlCollection controls = null;

		#endregion

		#region Properties

		/// <summary>
		/// Gets the collection of custom ribbon tab controls.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content),
		System.ComponentModel.Browsable(true),
		System.ComponentModel.TypeConverter(typeof(OBDELIXRibbonControlCollectionConverter)),
		System.ComponentModel.Description("Controls of the ribbon tabs."),
		System.ComponentModel.Editor(typeof(OBDELIXRibbonTabSetControlCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
		public OBDELIXRibbonControlCollection Controls
		{
			get
			{
				return this.controls;
			}
		}

		#endregion

		#region Overridable & protected methods.

		/// <summary>
		/// Allows the framework to extract controls from the component.
		/// </summary>
		/// <returns>A collection of the OBDELIXBaseControl objects.</returns>
		protected override OBDELIXRibbonControlCollection GetControls()
		{
			return this.controls;
		}

		/// <summary>
		/// Allows the framework to extract items from the component.
		/// </summary>
		/// <returns>A collection of the OBDELIXBaseControl objects.</returns>
		protected override OBDELIXRibbonControlCollection GetItems()
		{
			return null;
		}

		#endregion

		#region OBDELIXRibbonCustomControl

		#region Properties.
		/// <summary>
		/// The tooltip displayed for the control when the user points to it.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string ScreenTip
		{
			// These overrides have no meaning for this element. Getters return fixed values and
			// setters ignore input, so designer edits do not take effect.
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// The description for the control.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string SuperTip
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// The enabled flag.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override bool Enabled
		{
			get
			{
				return true;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Indicates whether the label is shown.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override bool ShowLabel
		{
			get
			{
				return true;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// The label displayed for the control.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string Label
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Key tip for the OBDELIXRibbonCustomControl.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string KeyTip
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// The visibility flag.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override bool Visible
		{
			get
			{
				return true;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Indicates the control is built-in or not.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override bool BuiltIn
		{
			get
			{
				return true;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Indicates the built-in control that will precede this element.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string InsertAfterMso
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Gets or sets the control that will precede the custom control.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string InsertAfterQ
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Indicates the built-in control that will follow this element.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string InsertBeforeMso
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Gets or sets the control that will follow the custom control.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string InsertBeforeQ
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Gets or sets a value that indicates whether to use the custom Office namespace.
		/// </summary>
		[System.ComponentModel.Browsable(true),
		System.ComponentModel.DefaultValue(false),
		System.ComponentModel.Description("")]
		public bool UseNamespace
		{
			get
			{
				// Stored on the ribbon object, not in a field, so the setting goes wherever
				// AsRibbon points.
				return this.AsRibbon.UseNamespace;
			}
			set
			{
				this.AsRibbon.UseNamespace = value;
			}
		}

		#endregion

		#region Overrided and protected methods.
		protected override string GetXmlType()
		{
			return "contextualTabs";
		}

		protected override System.Collections.SortedList GetAttributes()
		{
			// Empty because this element takes no attributes in the generated XML.
			return new System.Collections.SortedList();
		}

		protected override IADXRibbonComponent GetRoot()
		{
			// This element is a root of its own, unlike tabSet, which is resolved through its
			// owner.
			return this;
		}

		#endregion

		#endregion
	}

	/// <summary>
	/// Represents the Custom UI Editor tabSet component.
	/// </summary>
	[System.ComponentModel.DesignTimeVisible(false)]
	[System.ComponentModel.ToolboxItem(false)]
	[System.Runtime.InteropServices.ComVisible(false)]
	public sealed class OBDELIXRibbonTabSet : OBDELIXRibbonCustomControl
	{
		#region Constructors and destructor

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="container">IContainer instance that encapsulates zero or more components in Visual Studio .NET. 
		/// Note: Add this container to your own realization of the IContainer to get design-time support in Visual Studio .NET.</param>
		public OBDELIXRibbonTabSet(System.ComponentModel.IContainer container)
		{
			//
			// Required for Windows.Forms Class Composition Designer support
			//
			container.Add(this);
			this.InitializeComponent();
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		public OBDELIXRibbonTabSet()
		{
			//
			// Required for Windows.Forms Class Composition Designer support
			//
			this.InitializeComponent();
		}


		/// <summary>
		/// The clean-up code is placed in the overridden Dispose method.
		/// </summary>
		/// <param name="disposing">A value indicating whether this method is called from the Dispose method or a destructor.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && !this.disposed)
			{
				this.disposed = true;

				// Disposing the controls collection.
				this.controls.Dispose();
			}
			base.Dispose(disposing);
		}


		/// <summary>
		/// Initializes the component.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();

			this.controls = new OBDELIXRibbonControlCollection(this);
		}

		#endregion

		#region Declarations.

		// Indicates whether the Dispose method was called.
		private bool disposed = false;

		// Required designer variable.
		private System.ComponentModel.Container components = null;

		private OBDELIXRibbonControlCollection controls = null;
		#endregion

		#region Properties

		/// <summary>
		/// Gets the collection of custom ribbon tab controls.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content),
		System.ComponentModel.Browsable(true),
		System.ComponentModel.TypeConverter(typeof(OBDELIXRibbonControlCollectionConverter)),
		System.ComponentModel.Description("Controls of the ribbon tabs."),
		System.ComponentModel.Editor(typeof(OBDELIXRibbonTabsControlCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
		public OBDELIXRibbonControlCollection Controls
		{
			get
			{
				return this.controls;
			}
		}

		#endregion

		#region Overridable & protected methods.

		/// <summary>
		/// Allows the framework to extract controls from the component.
		/// </summary>
		/// <returns>A collection of the OBDELIXBaseControl objects.</returns>
		protected override OBDELIXRibbonControlCollection GetControls()
		{
			return this.controls;
		}

		/// <summary>
		/// Allows the framework to extract items from the component.
		/// </summary>
		/// <returns>A collection of the OBDELIXBaseControl objects.</returns>
		protected override OBDELIXRibbonControlCollection GetItems()
		{
			return null;
		}

		#endregion

		#region OBDELIXRibbonCustomControl

		#region Properties.

		/// <summary>
		/// The tooltip displayed for the control when the user points to it.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string ScreenTip
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// The description for the control.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string SuperTip
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// The enabled flag.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override bool Enabled
		{
			get
			{
				return true;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Indicates whether the label is shown.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override bool ShowLabel
		{
			get
			{
				return true;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// The label displayed for the control.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string Label
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Key tip for the OBDELIXRibbonCustomControl.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string KeyTip
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// The visibility flag.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override bool Visible
		{
			get
			{
				return true;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Indicates the control is built-in or not.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override bool BuiltIn
		{
			get
			{
				return true;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Indicates the built-in control that will precede this element.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string InsertAfterMso
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Gets or sets the control that will precede the custom control.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string InsertAfterQ
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Indicates the built-in control that will follow this element.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string InsertBeforeMso
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Gets or sets the control that will follow the custom control.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string InsertBeforeQ
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		#endregion

		#region Overrided and protected methods.
		protected override string GetXmlType()
		{
			return "tabSet";
		}

		protected override System.Collections.SortedList GetAttributes()
		{
			// The tab set is named only by idMso, taken from the ribbon Id.
			System.Collections.SortedList attributes = new System.Collections.SortedList();
			IADXRibbonComponent root = this.AsRibbon;
			
			attributes["idMso"] = root.Id;
			return attributes;
		}
		
		protected override IADXRibbonComponent GetRoot()
		{
			// Walks up from the owning collection to find its root. The owner chain must already
			// be in place, so calling this before the tab set is added to a collection throws.
			return this.AsRibbon.Collection.Owner.Root;
		}

		#endregion
		#endregion
	}

	/// <summary>
	/// Represents the Custom UI Editor tabs component.
	/// </summary>
	[System.Drawing.ToolboxBitmap(typeof(OBDELIXRibbonTabs), "RibbonTabs.bmp")]
	[System.ComponentModel.ToolboxItem(false)]
	[System.ComponentModel.DesignTimeVisible(true)]
	[System.Runtime.InteropServices.ComVisible(false)]
	public sealed class OBDELIXRibbonTabs : OBDELIXRibbonCustomControl
	{
		#region Constructors and destructor

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="container">IContainer instance that encapsulates zero or more components in Visual Studio .NET. 
		/// Note: Add this container to your own realization of the IContainer to get design-time support in Visual Studio .NET.</param>
		public OBDELIXRibbonTabs(System.ComponentModel.IContainer container)
		{
			//
			// Required for Windows.Forms Class Composition Designer support
			//
			container.Add(this);
			this.InitializeComponent();
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		public OBDELIXRibbonTabs()
		{
			//
			// Required for Windows.Forms Class Composition Designer support
			//
			this.InitializeComponent();
		}


		/// <summary>
		/// The clean-up code is placed in the overridden Dispose method.
		/// </summary>
		/// <param name="disposing">A value indicating whether this method is called from the Dispose method or a destructor.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && !this.disposed)
			{
				this.disposed = true;

				// Disposing the controls collection.
				this.controls.Dispose();
			}
			base.Dispose(disposing);
		}


		/// <summary>
		/// Initializes the component.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();

			this.controls = new OBDELIXRibbonControlCollection(this);
		}

		#endregion

		#region Declarations.

		// Indicates whether the Dispose method was called.
		private bool disposed = false;

		// Required designer variable.
		private System.ComponentModel.Container components = null;

		private OBDELIXRibbonControlCollection controls = null;

		#endregion

		#region Properties

		/// <summary>
		/// Gets the collection of custom ribbon tab controls.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content),
		System.ComponentModel.Browsable(true),
		System.ComponentModel.TypeConverter(typeof(OBDELIXRibbonControlCollectionConverter)),
		System.ComponentModel.Description("Controls of the ribbon tabs."),
		System.ComponentModel.Editor(typeof(OBDELIXRibbonTabsControlCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
		public OBDELIXRibbonControlCollection Controls
		{
			get
			{
				return this.controls;
			}
		}

		#endregion

		#region Overridable & protected methods.

		/// <summary>
		/// Allows the framework to extract controls from the component.
		/// </summary>
		/// <returns>A collection of the OBDELIXBaseControl objects.</returns>
		protected override OBDELIXRibbonControlCollection GetControls()
		{
			return this.controls;
		}

		/// <summary>
		/// Allows the framework to extract items from the component.
		/// </summary>
		/// <returns>A collection of the OBDELIXBaseControl objects.</returns>
		protected override OBDELIXRibbonControlCollection GetItems()
		{
			return null;
		}

		#endregion

		#region OBDELIXRibbonCustomControl

		#region Properties
		/// <summary>
		/// The tooltip displayed for the control when the user points to it.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string ScreenTip
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// The description for the control.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string SuperTip
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// The enabled flag.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override bool Enabled
		{
			get
			{
				return true;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Indicates whether the label is shown.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override bool ShowLabel
		{
			get
			{
				return true;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// The label displayed for the control.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string Label
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Key tip for the OBDELIXRibbonCustomControl.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string KeyTip
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// The visibility flag.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override bool Visible
		{
			get
			{
				return true;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Indicates the control is built-in or not.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override bool BuiltIn
		{
			get
			{
				return true;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Indicates the built-in control that will precede this element.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string InsertAfterMso
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Gets or sets the control that will precede the custom control.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string InsertAfterQ
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Indicates the built-in control that will follow this element.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string InsertBeforeMso
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Gets or sets the control that will follow the custom control.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string InsertBeforeQ
		{
			get
			{
				return string.Empty;
			}
			set
			{
				// skip
			}
		}

		/// <summary>
		/// Gets or sets a value that indicates whether to use the custom Office namespace.
		/// </summary>
		[System.ComponentModel.Browsable(true),
		System.ComponentModel.DefaultValue(false),
		System.ComponentModel.Description("")]
		public bool UseNamespace
		{
			get
			{
				return this.AsRibbon.UseNamespace;
			}
			set
			{
				this.AsRibbon.UseNamespace = value;
			}
		}

		#endregion

		#region Overrided and protected methods.
		protected override string GetXmlType()
		{
			return "tabs";
		}

		protected override System.Collections.SortedList GetAttributes()
		{
			return new System.Collections.SortedList();
		}

		protected override IADXRibbonComponent GetRoot()
		{
			// Returns itself, like contextualTabs, because this element is a root.
			return this;
		}

		#endregion

		#endregion
	}

	#endregion OBDELIXRibbonComponent

	#region OBDELIXRibbonControlBase
	/// <summary>
	/// Represents the basic Custom UI Editor built-in control component.
	/// </summary>
	[System.ComponentModel.ToolboxItem(false)]
	[System.Drawing.ToolboxBitmap(typeof(OBDELIXRibbonTab), "RibbonCommand.bmp")]
	[System.ComponentModel.DesignTimeVisible(true)]
	[System.Runtime.InteropServices.ComVisible(false)]
	public class OBDELIXRibbonBuiltInControl : OBDELIXRibbonCustomControl
	{
		#region Constructors and destructor
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="container">IContainer instance that encapsulates zero or more components in Visual Studio .NET. 
		/// Note: Add this container to your own realization of the IContainer to get design-time support in Visual Studio .NET.</param>
		public OBDELIXRibbonBuiltInControl(System.ComponentModel.IContainer container)
		{
			//
			// Required for Windows.Forms Class Composition Designer support
			//
			container.Add(this);
			this.InitializeComponent();
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		public OBDELIXRibbonBuiltInControl()
		{

			//
			// Required for Windows.Forms Class Composition Designer support
			//
			this.InitializeComponent();
		}


		/// <summary>
		/// The clean-up code is placed in the overridden Dispose method.
		/// </summary>
		/// <param name="disposing">A value indicating whether this method is called from the Dispose method or a destructor.</param>
		protected override void Dispose(bool disposing)
		{
			// Nothing of its own is released here. The flag only mirrors the other components
			// before the base Dispose runs.
			if (disposing && !this.disposed)
			{
				this.disposed = true;
			}
			base.Dispose(disposing);
		}


		/// <summary>
		/// Initializes the component.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.AsRibbon.BuiltIn = true;
		}

		#endregion

		#region Declarations.

		// Indicates whether the Dispose method was called.
		private bool disposed = false;

		// Required designer variable.
		private System.ComponentModel.Container components = null;

		// Indicates the action target.
		private OBDELIXRibbonActionTarget actionTarget = OBDELIXRibbonActionTarget.Button;

		// internal flag
		private bool inUse = false;
		#endregion

		#region Properties.

		/// <summary>
		/// Indicates the control is built-in or not.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override bool BuiltIn
		{
			get
			{
				return true;
			}
			set
			{
				//skip
			}
		}

		/// <summary>
		/// Indicates the built-in control that will precede this element.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string InsertAfterMso
		{
			get
			{
				return string.Empty;
			}
			set
			{
				//skip
			}
		}

		/// <summary>
		/// Gets or sets the control that will precede the custom control.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string InsertAfterQ
		{
			get
			{
				return string.Empty;
			}
			set
			{
				//skip
			}
		}

		/// <summary>
		/// Indicates the built-in control that will follow this element.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string InsertBeforeMso
		{
			get
			{
				return string.Empty;
			}
			set
			{
				//skip
			}
		}

		/// <summary>
		/// Gets or sets the control that will follow the custom control.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string InsertBeforeQ
		{
			get
			{
				return string.Empty;
			}
			set
			{
				//skip
			}
		}

		/// <summary>
		/// Label of this object.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string Label
		{
			get
			{
				return string.Empty;
			}
			set
			{
				//skip
			}
		}

		/// <summary>
		/// Flag indicates whether the Label is visible for this element.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override bool ShowLabel
		{
			get
			{
				return true;
			}
			set
			{
				//skip
			}
		}

		/// <summary>
		/// The enabled flag.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override bool Enabled
		{
			get
			{
				return true;
			}
			set
			{
				//skip
			}
		}

		/// <summary>
		/// Key tip for the OBDELIXRibbonCustomControl.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string KeyTip
		{
			get
			{
				return string.Empty;
			}
			set
			{
				//skip
			}
		}

		/// <summary>
		/// The tooltip displayed for the control when the user points to it.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string ScreenTip
		{
			get
			{
				return string.Empty;
			}
			set
			{
				//skip
			}
		}

		/// <summary>
		/// The description for the control.
		/// </summary>
		[System.ComponentModel.Browsable(false)]
		public override string SuperTip
		{
			get
			{
				return string.Empty;
			}
			set
			{
				//skip
			}
		}

		/// <summary>
		/// Gets or sets action target for the object.
		/// </summary>
		[System.ComponentModel.Browsable(true),
		System.ComponentModel.Description(""),
		System.ComponentModel.DefaultValue(OBDELIXRibbonActionTarget.Button)]
		public OBDELIXRibbonActionTarget ActionTarget
		{
			get
			{
				return this.actionTarget;
			}
			set
			{
				this.actionTarget = value;
			}
		}

		#endregion

		#region Events

		/// <summary>
		/// Occurs when the user clicks the control in the Ribbon.
		/// </summary>
		[System.ComponentModel.Description("")]
		public event OBDELIXRibbonOnAction_EventHandler OnAction;

		#endregion

		#region Overrided and protected methods

		protected override string GetXmlType()
		{
			return "command";
		}

		protected override void DoInternalAction(OBDELIXRibbonOnActionEventArgs e)
		{
			// inUse blocks a nested call to the handler while it is still running.
			if (this.OnAction != null && !this.inUse)
			{
				this.inUse = true;
				try
				{
					// The inner catch routes handler exceptions to the module's error handler
					// instead of letting them reach Office. The outer finally clears inUse even if
					// DoError itself throws.
					try
					{
						OnAction(this, e);
					}
					catch (System.Exception E)
					{
						this.AsRibbon.OBDELIXModule.DoError(this, OBDELIXExternalException.Wrap(E));
					}
				}
				finally
				{
					this.inUse = false;
				}
			}
		}

		protected override System.Collections.SortedList GetAttributes()
		{
			System.Collections.SortedList attributes = new System.Collections.SortedList();

			attributes["idMso"] = this.AsRibbon.Id;
			// The callback names must match the methods the host exposes to the ribbon, or Office
			// cannot bind them.
			attributes["getEnabled"] = "getEnabled_Callback";
			// Repurposed targets get their own callbacks, since those take over the built-in
			// command's click. Any action target without a case writes no onAction attribute.
			switch (this.actionTarget)
			{
				case OBDELIXRibbonActionTarget.Button:
					attributes["onAction"] = "onActionCommon_Callback";
					break;
				case OBDELIXRibbonActionTarget.ButtonRepurposed:
					attributes["onAction"] = "onActionCommonRepurposed_Callback";
					break;
				case OBDELIXRibbonActionTarget.CheckBox:
					attributes["onAction"] = "onActionState_Callback";
					break;
				case OBDELIXRibbonActionTarget.DropDown:
					attributes["onAction"] = "onActionSelected_Callback";
					break;
				case OBDELIXRibbonActionTarget.Gallery:
					attributes["onAction"] = "onActionSelected_Callback";
					break;
				case OBDELIXRibbonActionTarget.ToggleButton:
					attributes["onAction"] = "onActionState_Callback";
					break;
				case OBDELIXRibbonActionTarget.ToggleButtonRepurposed:
					attributes["onAction"] = "onActionStateRepurposed_Callback";
					break;
			}
			return attributes;
		}

		protected override IADXRibbonComponent GetRoot()
		{
			// A built-in command is not a root and has no child controls or items, so these return
			// null.
			return null;
		}

		protected override OBDELIXRibbonControlCollection GetControls()
		{
			return null;
		}

		protected override OBDELIXRibbonControlCollection GetItems()
		{
			return null;
		}
		#endregion
	}
	#endregion OBDELIXRibbonControlBase
}
