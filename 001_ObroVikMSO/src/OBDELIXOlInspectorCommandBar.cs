using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
 	/// <summary>
    /// Represents a command bar object that adds the corresponding toolbar/menu to Microsoft Outlook Inspector immediately after opening a new inspector window.
	/// </summary>
	/// <seealso cref="ObroVik.MSO.OBDELIXCommandBar">OBDELIXCommandBar Component</seealso>
	/// <seealso cref="ObroVik.MSO.OBDELIXOlExplorerCommandBar">OBDELIXOlExplorerCommandBar Component</seealso>
	
	[ToolboxBitmap(typeof(OBDELIXCommandBar), "OlInspectorCommandBar.bmp")]
	[Designer(typeof(OBDELIXCommandBarDesigner))]
	[DesignTimeVisible(true), ToolboxItem(false) , ComVisible(false)]
	public class OBDELIXOlInspectorCommandBar : OBDELIXCommandBar
	{
		private bool disposed = false;
		private string folderName = "*";
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Keep in step with the DefaultValue attribute on ItemTypes.
		/// </summary>
		private OBDELIXOlInspectorItemTypes objClass = OBDELIXOlInspectorItemTypes.olMail;
		private OBDELIXFolderNamesCollection folderNames = null;

		#region .ctor
		/// <summary>
		/// See the OBDELIXOlInspectorCommandBar class members.
		/// </summary>
		/// <param name="container">See the OBDELIXOlInspectorCommandBar class members.</param>
		public OBDELIXOlInspectorCommandBar(System.ComponentModel.IContainer container)
		{
			// Adding to the container makes the container dispose this bar when the container
			// itself is disposed.
			container.Add(this);
			InitializeComponent();
		}

		/// <summary>
		/// See the OBDELIXOlInspectorCommandBar class members.
		/// </summary>
		public OBDELIXOlInspectorCommandBar()
		{
			InitializeComponent();
		}

		#endregion

		#region Component Designer generated code
		/// <summary>
		/// Unlike the explorer bar, ribbonSupport is not set here, so the base class value stays.
		/// </summary>
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
			folderNames = new OBDELIXFolderNamesCollection(this);
		}
		#endregion

		#region Dispose 
		protected override void Dispose(bool disposing)
		{
			// The flag makes the folder list be cleared only once; base.Dispose is still called
			// every time.
			if(disposing && !disposed)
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
		/// This property is not relevant for OBDELIXOlInspectorCommandBar.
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
		[Description("Returns or sets the item types that the command bar is be shown for.")]
		[DefaultValue(OBDELIXOlInspectorItemTypes.olMail),
		Browsable(true), Editor(typeof(OBDELIXOlInspectorItemTypesEditor), typeof(UITypeEditor)), 
		TypeConverter(typeof(OBDELIXOlInspectorItemTypesConvertor))]
		public OBDELIXOlInspectorItemTypes ItemTypes
		{
			get
			{
				return objClass;
			}
			set
			{
				objClass = value;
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
				// Null is stored as an empty string, so the getter never returns null.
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
		#endregion
	}
}
