using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Reflection;
using System.Windows.Forms;
using System.Runtime.InteropServices;


namespace ObroVik.MSO
{
    /// <summary>
    /// Represents a folder property page.
    /// </summary>
	/// <seealso cref="ObroVik.MSO.OBDELIXOlItemPage">OBDELIXOlItemPage Component</seealso>
	[DesignTimeVisible(false), ToolboxItem(false) , ComVisible(false)]
    public sealed class OBDELIXOlFolderPage : System.ComponentModel.Component
    {
		private bool disposed = false;
		private string folderName = "*";
		private string pageProgId = string.Empty;
		private string pageTitle = string.Empty;
		private string pageType = string.Empty;
		private Control pageControl = null;
		private OBDELIXAddinModule addinModule = null;
		private OBDELIXOlFolderPageCollection collection = null;
		private OBDELIXFolderNamesCollection folderNames = null;
		private OBDELIXOlExplorerItemTypes itemTypes = OBDELIXOlExplorerItemTypes.olMailItem;
		
		#region .ctor
	 
		/// <summary>
		/// See the OBDELIXOlFolderPage class members.
		/// </summary>
		/// <param name="container">See the OBDELIXOlFolderPage class members.</param>
		public OBDELIXOlFolderPage(System.ComponentModel.IContainer container)
		{
            InitializeComponent();
		}

		/// <summary>
		/// See the OBDELIXOlFolderPage class members.
		/// </summary>
		public OBDELIXOlFolderPage()
		{
			InitializeComponent();
		}

		#endregion

		#region Dispose
		protected override void Dispose(bool disposing)
		{
			if (disposing && !disposed)
			{
				disposed = true;
				// The page leaves its owning collection before its control is disposed, so the
				// collection never holds a disposed page.
				if (this.collection != null)
					this.collection.Remove(this);
				if (this.pageControl != null)
				{
					try
					{
						// Errors from disposing the page control are swallowed so base.Dispose
						// still runs.
						this.pageControl.Dispose();
					}
					catch
					{
					}
				}
			}
			base.Dispose(disposing);
		}
		#endregion

		private void InitializeComponent()
		{
			folderNames = new OBDELIXFolderNamesCollection(this);
		}

		#region Properties

        /// <summary>
        /// Gets or sets the name of the folder where the property page will appear.
        /// </summary>
        [Browsable(true), Description("The folder that the property page will be shown for."), DefaultValue("*")]
        public string FolderName
		{
			get
			{
				return folderName;
			}
			set
			{
				// Unlike the command bars, null is stored as given, so the getter can return null.
				folderName = value;
			} 
		}

        /// <summary>
        /// Gets a collection of folder names where the property page will appear.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
        Browsable(true), Description("The folders that the property page will be shown for.")]
		public OBDELIXFolderNamesCollection FolderNames
		{
			get
			{
				return folderNames;
			}
		}

        /// <summary>
        /// Gets or sets the ProgID of the property page.
        /// </summary>
        [ObsoleteAttribute("The 'PageProgID' property is deprecated in the current ObroVik version. Please use the PageType property instead.")]
		[ Browsable(false), Description("The ProgID of the property page."), DefaultValue("")]
		public string PageProgID
		{
			get
			{
				return pageProgId;
			}
			set
			{
				// PageProgID and PageType exclude each other. Any value other than an empty
				// string, null included, clears PageType. An empty string leaves PageType as it
				// is.
				pageProgId = value;
				if (pageProgId != string.Empty)
				{
					pageType = string.Empty;
				}
			}
		}

        /// <summary>
        /// Gets or sets the type name of the property page.
        /// </summary>
        [Browsable(true), DefaultValue(""), Description("The type name of the property page."), Editor(typeof(OBDELIXProgIdEditor), typeof(UITypeEditor)),
        TypeConverter(typeof(OBDELIXForCheckingPurposesConverter)), RefreshProperties(RefreshProperties.Repaint)]
		public string PageType
		{
			get
			{
				return pageType;
			}
			set
			{
				// Any value other than an empty string, null included, clears PageProgID. For
				// example, setting PageType to "MyPage" empties a stored ProgID.
				pageType = value;
				if (pageType != string.Empty)
				{
					pageProgId = string.Empty;
				}
			}
		}

        /// <summary>
        /// Gets or sets the title of the property page tab.
        /// </summary>
        [Browsable(true), Description("The title of the property page tab."), DefaultValue("")]
        public string PageTitle
		{
			get
			{
				return pageTitle;
			}
			set
			{
				pageTitle = value;
				// The title reaches an existing control only when it was built from PageType. It
				// is set through reflection because the control type is known only at run time. A
				// control without a string Caption property keeps its own title, and setter errors
				// are ignored.
				if ((pageControl != null) && (pageType != string.Empty))
				{
					PropertyInfo pi = pageControl.GetType().GetProperty("Caption", typeof(string));
					if (pi != null)
					{
						try
						{
							pi.SetValue(pageControl, pageTitle, null);
						}
						catch
						{
						}
					}
				}
			}
		}

        /// <summary>
        /// Returns a control (System.Windows.Forms.Control) that represents the property page.
        /// </summary>
        [Browsable(false), Description("Returns a control (System.Windows.Forms.Control) that represents the property Page.")]
		public Control PageControl
		{
			get
			{
				// The control is created on the first read and cached. The type is looked up only
				// in the add-in module's assembly, and an unknown name yields null rather than an
				// exception. addinModule must already be set, through SetCollection or SetModule.
				if ((pageControl == null) && (PageType != string.Empty))
				{
					Type ownerType = addinModule.GetType().Assembly.GetType(this.PageType, false);
					if (ownerType != null)
					{
						try
						{
							// A type that is not a Control yields null. Nothing is cached then, so
							// the next read tries again.
							pageControl = Activator.CreateInstance(ownerType) as Control;
						}
						catch (Exception ex)
						{
							// Creation errors go to the module's error handler instead of the
							// caller.
							addinModule.DoError(this, ex);
						}
						if ((pageControl != null) && (PageTitle != string.Empty))
						{
							PropertyInfo pi = pageControl.GetType().GetProperty("Caption", typeof(string));
							if (pi != null)
							{
								try
								{
									pi.SetValue(pageControl, PageTitle, null);
								}
								catch
								{
								}
							}

						}
					}
				}
				return pageControl;
			}
			set
			{
				pageControl = value;
			}
		}
		
        /// <summary>
        /// Gets or sets the item types the property page is shown for.
        /// </summary>
		[Description("Item types for which the property page will be shown."),
		DefaultValue(OBDELIXOlExplorerItemTypes.olMailItem),
		Browsable(true), Editor(typeof(OBDELIXOlExplorerItemTypesEditor), typeof(UITypeEditor)),
		TypeConverter(typeof(OBDELIXOlExplorerItemTypesConvertor))]
		public OBDELIXOlExplorerItemTypes ItemTypes
		{
			get
			{
				return itemTypes;
			}
			set
			{
				itemTypes = value;
			}
		}

		#endregion

		#region Others
		
        /// <summary>
        /// Returns the object collection that holds the current object.
        /// </summary>
	    [Browsable(false)]
		public OBDELIXOlFolderPageCollection Collection
		{
			get { return this.collection; }
		}

		internal void SetCollection(OBDELIXOlFolderPageCollection collection)
		{
			this.collection = collection;
			if (this.collection != null)
			{
				// Joining a collection adopts its Owner as the module; a null collection leaves
				// the current module unchanged.
				this.addinModule = this.collection.Owner;
			}
		}

		internal void SetModule(OBDELIXAddinModule module)
		{
			this.addinModule = module;
		}
		#endregion
    }
}
