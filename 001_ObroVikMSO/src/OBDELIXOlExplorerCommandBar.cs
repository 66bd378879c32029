using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Runtime.InteropServices;


namespace ObroVik.MSO
{
	/// <summary>
	/// Represents a command bar object that adds the corresponding toolbar/menu to Microsoft Outlook Explorer immediately after opening a new explorer window.
	/// </summary>
	/// <seealso cref="ObroVik.MSO.OBDELIXCommandBar">OBDELIXCommandBar Component</seealso>
	/// <seealso cref="ObroVik.MSO.OBDELIXOlInspectorCommandBar">OBDELIXOlInspectorCommandBar Component</seealso>
	
	[ToolboxBitmap(typeof(OBDELIXCommandBar), "OlExplorerCommandBar.bmp")]
	[Designer(typeof(OBDELIXCommandBarDesigner))]
	[DesignTimeVisible(true), ToolboxItem(false) , ComVisible(false)]
	public class OBDELIXOlExplorerCommandBar : OBDELIXCommandBar
	{
		private bool disposed = false;
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Keep in step with the DefaultValue attribute on ItemTypes, or the designer will
		/// serialize the default as a change.
		/// </summary>
		private OBDELIXOlExplorerItemTypes itemTypes = OBDELIXOlExplorerItemTypes.olMailItem;
		private OBDELIXFolderNamesCollection folderNames = null;
		private string folderName = "*";
		
		#region .ctor

		/// <summary>
		/// See the OBDELIXOlExplorerCommandBar class members.
		/// </summary>
		/// <param name="container">See the OBDELIXOlExplorerCommandBar class members.</param>
		public OBDELIXOlExplorerCommandBar(System.ComponentModel.IContainer container)
		{
			// Adding to the container makes the container dispose this bar when the container
			// itself is disposed.
			container.Add(this);
			InitializeComponent();
		}

		/// <summary>
		/// See the OBDELIXOlExplorerCommandBar class members.
		/// </summary>
		public OBDELIXOlExplorerCommandBar()
		{
			InitializeComponent();
		}

		#endregion

		#region Component Designer generated code
		/// <summary>
		/// Explorer bars switch ribbonSupport on here; the folder list is created once and belongs
		/// to this bar.
		/// </summary>
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
			folderNames = new OBDELIXFolderNamesCollection(this);
            ribbonSupport = true;
		}
		#endregion

		#region Dispose
		protected override void Dispose(bool disposing)
		{
			// The flag makes the folder list be cleared only once, even if Dispose runs again;
			// base.Dispose is still called every time.
			if (disposing && !disposed)
			{
				disposed = true;
				if (this.folderNames != null)
					this.folderNames.Clear();
			}
			base.Dispose(disposing);
		}
		#endregion

		#region Properties
		/// <summary>
		/// This property is not relevant for OBDELIXOlExplorerCommandBar.
		/// </summary>
		[Browsable(false)]
		public override OBDELIXOfficeHostApp SupportedApps
		{
			get
			{
				return base.SupportedApps;
			}
			// The value is ignored, so SupportedApps always reads whatever the base class returns.
			set
			{
			}
		}

        /// <summary>
        /// Gets or sets a value indicating whether the Office object (of the COM Add-in component) is shown or hidden.
        /// </summary>
        [DefaultValue(true)]
        [Browsable(true)]
        public override bool Visible
        {
            get
            {
                return base.Visible;
            }
            set
            {
                base.Visible = value;
            }
        }

		/// <summary>
		/// Gets or sets the item types the command bar is shown for.
		/// </summary>
		[Description("Returns or sets the item types that the command bar will be shown for.")]
		[DefaultValue(OBDELIXOlExplorerItemTypes.olMailItem),
		Browsable(true), Editor(typeof(OBDELIXOlExplorerItemTypesEditor), typeof(UITypeEditor)),
		TypeConverter(typeof(OBDELIXOlExplorerItemTypesConvertor))]
		public OBDELIXOlExplorerItemTypes ItemTypes
		{
			get
			{
				return this.itemTypes;
			}
			set
			{
				this.itemTypes = value;
			}
		}

		/// <summary>
		/// Gets or sets the name of the folder the command bar is shown for.
		/// </summary>
		[Description("The name of the folder that the command bar will be shown for."), DefaultValue("*")]
		[Browsable(true)]
		public string FolderName
		{
			get
			{
				return folderName;
			}
			set
			{
				// Null is stored as an empty string, so the getter never returns null; the default
				// is "*".
				if (value == null)
				{
					folderName = string.Empty;
				}
				else
				{
					folderName = value;
				}
			}
		}

		/// <summary>
		/// Gets a collection of folder names the command bar is shown for.
		/// </summary>
		[Description("The names of the folders that the command bar will be shown for."), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Browsable(true)]
		public OBDELIXFolderNamesCollection FolderNames
		{
			get
			{
				return folderNames;
			}
		}

        /// <summary>
        /// Used to determine whether the command bar will be shown in the Ribbon UI.
        /// </summary>
        [Description("True if the command bar is shown in the Ribbon UI."), DefaultValue(true)]
        [Browsable(true)]
        public override bool UseForRibbon
        {
            get
            {
                return base.UseForRibbon;
            }
            set
            {
                base.UseForRibbon = value;
            }
        }

		#endregion
    }
}
