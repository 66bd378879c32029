/*
 * Lets a Windows Forms UserControl serve as an Outlook folder or item property page through
 * IPropertyPage. Outlook's Dirty and Apply calls are forwarded to the public Dirty and Apply
 * events, and GetPageInfo reports HelpFile and HelpContext. The page reaches its COM client site
 * by reflection on the non-public Control.ActiveXInstance property and caches it in clientSite.
 * OnStatusChange passes a status change on to that site, and each Load releases and fetches the
 * site again. COM registration adds, and unregistration removes, a "Control" subkey under the
 * class key.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Drawing;
using System.Text;

namespace ObroVik.MSO
{
    /// <summary>
    /// Represents a control that handles Outlook folder and item property pages.
    /// </summary>
    /// <seealso cref="ObroVik.MSO.OBDELIXOlFolderPage">OBDELIXOlFolderPage Component</seealso>
    /// <seealso cref="ObroVik.MSO.OBDELIXOlItemPage">OBDELIXOlItemPage Component</seealso>
    [Guid("7778C053-6FF1-409a-A0B9-CE47F50ECAC3"), ToolboxItem(false)]
	public class OBDELIXOlPropertyPage : System.Windows.Forms.UserControl, IPropertyPage
	{
        #region Outlook Events

		/// <summary>
		/// Occurs when the user changes data in the page.
		/// </summary>
        [Category("Outlook")]
		public event OBDELIXDirty_EventHandler Dirty;

        /// <summary>
        /// With no handler attached the page always reports itself dirty; otherwise handlers set
        /// e.Dirty, and the value left after every handler has run is returned.
        /// </summary>
        bool IPropertyPage.Dirty
        {
            get
            {
                if (this.Dirty != null)
                {
                    OBDELIXDirtyEventArgs e = new OBDELIXDirtyEventArgs();
                    this.Dirty(this, e);
                    return e.Dirty;
                }
                else return true;
            }
        }

        /// <summary>
        /// Occurs when the user clicks OK, Close, or Apply in the Properties dialog box.
        /// </summary>
        [Category("Outlook")]
		public event System.EventHandler Apply;

        /// <summary>
        /// With no subscriber, Apply from Outlook does nothing.
        /// </summary>
        void IPropertyPage.Apply()
        {
            if (this.Apply != null)
			{
                this.Apply(this, EventArgs.Empty);
			}
        }

        #endregion

        private System.ComponentModel.Container components = null;
		private string helpFile = string.Empty;
		private int helpContext = 0;

		/// <summary>
		/// Cached client site: null until GetClientSite succeeds, and reset to null on Load or when
		/// a call through it fails.
		/// </summary>
		protected object clientSite = null;

        /// <summary>
        /// -518 is the standard caption DISPID, so COM callers that read the caption by dispatch ID
        /// get the title field.
        /// </summary>
        [DispId(-518)]
        public string Caption
		{
			get
			{
				return title;
			}
			set
			{
                title = value;
			}
		}

        /// <summary>
        /// Copies the current HelpFile and HelpContext property values into the ref parameters
        /// supplied by the caller.
        /// </summary>
        void IPropertyPage.GetPageInfo(ref string helpFile, ref int helpContext)
        {
            helpFile = this.HelpFile;
            helpContext = this.HelpContext;
        }

        /// <summary>
        /// Gets or sets the path and file name of the Help file.
        /// </summary>
        [Category("Outlook")]
		[DefaultValue(""), Browsable(true)]
        public string HelpFile
        {
            get
            {
				return this.helpFile;
			}
			set
			{
				this.helpFile = value;
			}
		}

        /// <summary>
        /// Gets or sets Help file context ID.
        /// </summary>
		[Category("Outlook")]
		[DefaultValue(0), Browsable(true)]
        public int HelpContext
        {
            get
            {
				return this.helpContext;
			}
			set
			{
				this.helpContext = value;
			}
		}

        string title = string.Empty;

        public OBDELIXOlPropertyPage()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
		{
			this.Name = "OlPropertyPage";
			this.Size = new System.Drawing.Size(168, 136);
			this.Load += new System.EventHandler(this.OlPropertyPage_Load);

		}
		
        /// <summary>
        /// Linear, case-sensitive exact match on the name; returns the first match, or null when no
        /// property has that name.
        /// </summary>
        PropertyInfo GetMemberByName(PropertyInfo[] pi, string suche)
        {
            foreach (PropertyInfo pro in pi)
            {
				if (pro.Name == suche)
				{
					return pro;
				}
            }
			return null;
        }

        private void GetClientSite() 
        {
            if (!this.DesignMode)
            {
                try
                {
					    string coreAssemblyFileName;
						coreAssemblyFileName = typeof(Object).Assembly.CodeBase;
						coreAssemblyFileName = coreAssemblyFileName.Replace("mscorlib.dll", "System.Windows.Forms.dll");
						coreAssemblyFileName = coreAssemblyFileName.Replace("file:///", string.Empty);
						coreAssemblyFileName = AssemblyName.GetAssemblyName(coreAssemblyFileName).FullName;

					    string AssemblyQualified = Assembly.CreateQualifiedName(coreAssemblyFileName, "System.Windows.Forms.Control");

                    // Loading by assembly-qualified name binds Control from exactly that assembly
                    // identity.
                    Type asmCoreType = Type.GetType(AssemblyQualified);
					
                    BindingFlags bindingFlags = BindingFlags.IgnoreCase | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static;
					
                    PropertyInfo[] properties = asmCoreType.GetProperties(bindingFlags); 
					PropertyInfo propertyInfo = GetMemberByName(properties, "ActiveXInstance");

                    // ActiveXInstance is read from this control; it is non-public, hence the
                    // NonPublic binding flags above.
                    object activeXInstance = propertyInfo.GetValue(this, null);

                    clientSite = activeXInstance.GetType().InvokeMember("GetClientSite", BindingFlags.Public | BindingFlags.InvokeMethod | bindingFlags, null, activeXInstance, new object[] {});
                }
				catch (Exception ex)
                {
                    MessageBox.Show(this.GetType().Name + " error: the add-in has fired an exception. " + ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// Lazy lookup: the site is fetched only when none is cached.
        /// </summary>
        void UpdateClientSite()
        {
            if (clientSite == null)
            {
                this.GetClientSite();
            }
        }

        /// <summary>
        /// Tries the cached site first. On any failure the cache is discarded, the site is fetched
        /// again and the call is retried once. If the lookup fails, clientSite stays null, the call
        /// throws, and the error ends in the message box.
        /// </summary>
        public void OnStatusChange()
        {
            try
            {
                UpdateClientSite();
                clientSite.GetType().InvokeMember("OnStatusChange", BindingFlags.InvokeMethod, null, clientSite, new object[] {});
            }
            catch
            {
                clientSite = null;
                UpdateClientSite();
                try
                {
                    clientSite.GetType().InvokeMember("OnStatusChange", BindingFlags.InvokeMethod, null, clientSite, new object[] {});
                }
				catch (Exception ex)
                {
                    MessageBox.Show(this.GetType().Name + " error: the add-in has fired an exception. " + ex.Message, ex.Source, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// On every load, any site already held is released as a COM object and cleared even if the
        /// release throws. A fresh site is then fetched, so the cache cannot survive from an
        /// earlier load.
        /// </summary>
        void OlPropertyPage_Load(object sender, System.EventArgs e)
        {
            if (clientSite != null)
            {
                try
                {
                    try
                    {
                        Globals.ReleaseComObject(clientSite);
                    }
                    catch {}
                }
                finally
                {
                    clientSite = null;
                }
            }
            UpdateClientSite();
        }

		/// <summary>
		/// Receives the class's registry path. The HKEY_CLASSES_ROOT\ prefix is stripped because
		/// OpenKey works relative to ClassesRoot. Creates an empty Control subkey. Errors are
		/// swallowed so that they do not abort registration.
		/// </summary>
		[ComRegisterFunction()]
        public static void OlPropertyPageRegister(string key)
        {
            try
            {
                StringBuilder keyName = new StringBuilder(key);
                keyName.Replace(@"HKEY_CLASSES_ROOT\", "");
                using (OBDELIXRegistry reg = OBDELIXRegistry.ClassesRoot.OpenKey(keyName.ToString(), true))
                {
                    if (reg.CurrentKey != null)
                    {
						using (OBDELIXRegistry hk = OBDELIXRegistry.CreateSubKey(reg, "Control")) {} 
                    }
                } 
            }
            catch 
            {
            }
        }
		
        /// <summary>
        /// Mirrors registration. DeleteSubKey with false does not throw when the Control subkey is
        /// absent, and other errors are swallowed.
        /// </summary>
        [ComUnregisterFunction()]
        public static void OlPropertyPageUnregister(string key)
        {
            try
            {
                StringBuilder keyName = new StringBuilder(key);
                keyName.Replace(@"HKEY_CLASSES_ROOT\", "");
                using (OBDELIXRegistry reg = OBDELIXRegistry.ClassesRoot.OpenKey(keyName.ToString(), true))
                {
                    if (reg.CurrentKey != null)
                    {
                        reg.CurrentKey.DeleteSubKey("Control", false);
                    }
                }
            }
            catch 
            {
            }
        }
	}
}
