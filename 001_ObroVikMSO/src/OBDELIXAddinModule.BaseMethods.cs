/*
 * Holds the design-time and run-time configuration of an Office add-in module: plain property
 * wrappers over private fields, an Outlook options page control built lazily from a type name, and
 * command bar lookups over the cmdByIndex list. PageType and PageProgID exclude each other,
 * because setting either one to a non-empty value clears the other. At design time, the
 * RegisterForAllUsers setter writes the matching privileges attribute into the project's loader
 * manifest. The HandleShortcuts setter removes and rebuilds the thread keyboard hook and the
 * hidden message window that SendMessage posts to. The static proxy helpers call members on
 * remoting transparent proxies through reflection and return null for any other object.
 */
using Microsoft.Win32;
using System;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Drawing.Imaging;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.Remoting;
using System.ComponentModel.Design;
using System.Xml;
using System.Text;
using System.Configuration.Install;

namespace ObroVik.MSO
{
  public partial class OBDELIXAddinModule : System.ComponentModel.Component, Extensibility.IDTExtensibility2,
    ICustomTaskPaneConsumer, IRibbonExtensibility, IFormRegionStartup,
    UCOMIConnectionPointContainer, UCOMIEnumConnectionPoints
  {
    #region Base methods
    /// <summary>
    /// Returns the collection of Outlook folder's property pages
    /// </summary>
    [Browsable(true)]
    [Category("Microsoft Outlook")]
    [Description("Returns an OBDELIXOlFolderPageCollection collection of Outlook property pages for the Folder Properties dialog.")]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
    public OBDELIXOlFolderPageCollection FolderPages
    {
      // Because of DesignerSerializationVisibility.Content, the designer serializes the pages held
      // in this collection rather than assigning the property itself, so the getter alone is
      // enough.
      get { return folderPages; }
    }

    /// <ADDINAUTOGENREGION>
    /// Returns a value specifying how the add-in will be loaded by the host application.
    /// </ADDINAUTOGENREGION>
    [Browsable(true)]
    [Description("Returns or sets a value specifying how the add-in will be loaded by the host application.")]
    [DefaultValue(OBDELIXLoadBehavior.lbLoadAtStartup | OBDELIXLoadBehavior.lbConnected)]
    [Editor(typeof(OBDELIXLoadBehaviorEditor), typeof(System.Drawing.Design.UITypeEditor))]
    [RefreshProperties(RefreshProperties.Repaint)]
    [TypeConverter(typeof(OBDELIXLoadBehaviorConvertor))]
    public OBDELIXLoadBehavior LoadBehavior
    {
      // Stored as given; the flags combination in DefaultValue is what the property grid treats as
      // the unchanged value.
      get { return loadBehavior; }
      set { loadBehavior = value; }
    }

    /// <ADDINAUTOGENREGION>
    /// Returns the description of an add-in.
    /// </ADDINAUTOGENREGION>
    [Browsable(true)]
    [Description("Returns or sets the add-in description.")]
    [DefaultValue("")]
    [RefreshProperties(RefreshProperties.Repaint)]
    public string Description
    {
      get { return description; }
      set { description = value; }
    }

    /// <ADDINAUTOGENREGION>
    /// Specifies whether alerts are shown when the add-in is being installed and the host is not closed.
    /// </ADDINAUTOGENREGION>
    [Browsable(true)]
    [Description("Specifies to show alerts when the add-in is being installed and the host is not closed.")]
    [DefaultValue(true)]
    public bool DisplayAlerts
    {
      // Only stores the flag; nothing in this part of the class reads it.
      get { return displayAlerts; }
      set { displayAlerts = value; }
    }

    /// <ADDINAUTOGENREGION>
    /// Returns a value specifying the application supported by the add-in.
    /// </ADDINAUTOGENREGION>
    [Browsable(true)]
    [Description("Returns or sets host applications supported by the add-in.")]
    [RefreshProperties(RefreshProperties.Repaint)]
    [Editor(typeof(OBDELIXSupportedAppsEditor), typeof(System.Drawing.Design.UITypeEditor))]
    [DefaultValue(OBDELIXOfficeHostApp.ohaUnknown)]
    [TypeConverter(typeof(OBDELIXHostAppSetConvertor))]
    public OBDELIXOfficeHostApp SupportedApps
    {
      get { return obdelixHostAppSet; }
      set { obdelixHostAppSet = value; }
    }

    /// <ADDINAUTOGENREGION>
    /// Specifies the ProgID for the property page displayed in the Tools | Options dialog in Outlook.
    /// </ADDINAUTOGENREGION>
    [ObsoleteAttribute("The 'PageProgID' property is deprecated in the current ObroVik version. Please use the PageType property instead.", false)]
    [Browsable(false)]
    [Description("Returns or sets the ProgID of the property page that will be added to the Tools | Options dialog box in Outlook.")]
    [Category("Microsoft Outlook")]
    [DefaultValue("")]
    public string PageProgID
    {
      // Setting a non-empty ProgID clears PageType, so at most one of the two page sources is
      // non-empty; assigning string.Empty leaves PageType untouched.
      get { return pageProgID; }
      set
      {
        pageProgID = value;
        // A null value also counts as different from string.Empty here, so assigning null clears
        // pageType as well.
        if (pageProgID != string.Empty)
          pageType = string.Empty;
      }
    }

    /// <ADDINAUTOGENREGION>
    /// Specifies the Title for the property page displayed in the Tools | Options dialog in Outlook.
    /// </ADDINAUTOGENREGION>
    [Browsable(true)]
    [Description("Returns or sets the title of the property page that will be added to the Tools | Options dialog box in Outlook.")]
    [Category("Microsoft Outlook")]
    [DefaultValue("")]
    public string PageTitle
    {
      get { return pageTitle; }
      set
      {
        // The new title reaches an existing control only when it was built from PageType;
        // otherwise the PageControl getter applies it when it first creates the control.
        pageTitle = value;
        if (pageControl != null && pageType != string.Empty)
        {
          // The caption is set through reflection on any public string property named Caption, so
          // page types without such a property simply keep their own caption.
          PropertyInfo pi = pageControl.GetType().GetProperty("Caption", typeof(string));
          if (pi != null)
          {
            // Errors thrown by the Caption setter are swallowed, so a failing page cannot stop the
            // title from being stored.
            try
            { pi.SetValue(pageControl, pageTitle, null); }
            catch { }
          }
        }
      }
    }

    /// <ADDINAUTOGENREGION>
    /// Specifies the type full name for the property page displayed in the Tools | Options dialog in Outlook.
    /// </ADDINAUTOGENREGION>
    [Browsable(true)]
    [Description("Returns or sets the type name of the property page that will be added to the Tools | Options dialog box in Outlook.")]
    [Category("Microsoft Outlook")]
    [RefreshProperties(RefreshProperties.Repaint)]
    [Editor(typeof(OBDELIXProgIdEditor), typeof(System.Drawing.Design.UITypeEditor))]
    [DefaultValue("")]
    public string PageType
    {
      get { return pageType; }
      set
      {
        pageType = value;
        if (pageType != string.Empty)
          pageProgID = string.Empty;
      }
    }

    /// <ADDINAUTOGENREGION>
    /// Returns the control representing an Outlook Property Page.
    /// </ADDINAUTOGENREGION>
    [Browsable(false)]
    [Description("Returns a control representing an Outlook Property Page.")]
    public System.Windows.Forms.Control PageControl
    {
      get
      {
        // Lazy creation: the control is built on the first read and then cached; when PageType is
        // empty, the cached value or null is returned as it is.
        if (pageControl == null && this.PageType != string.Empty)
        {
          // The local Type hides the pageType string field, which is why the name is read through
          // this.PageType; the lookup searches only this module's assembly and returns null
          // instead of throwing when the name is not found.
          Type pageType = this.GetType().Assembly.GetType(this.PageType, false);
          if (pageType != null)
          {
            // Construction failures go to DoError; a type that is not a Control yields null
            // through the as cast, so the next read tries again.
            try
            { pageControl = Activator.CreateInstance(pageType) as System.Windows.Forms.Control; }
            catch (Exception E)
            { DoError(this, E); }
            // Same reflective Caption assignment as in the PageTitle setter, so a title set before
            // the control existed still reaches it.
            if (pageControl != null && this.PageTitle != string.Empty)
            {
              PropertyInfo pi = pageControl.GetType().GetProperty("Caption", typeof(string));
              if (pi != null)
              {
                try
                { pi.SetValue(pageControl, this.PageTitle, null); }
                catch { }
              }
            }
          }
        }
        return pageControl;
      }
      // A control assigned here is stored as it is, without the Caption from PageTitle being
      // applied.
      set { pageControl = value; }
    }

    #region OBDELIXRegAddin
    [Browsable(true)]
    [Description("Returns or sets the name of the add-in.")]
    [DefaultValue("")]
    public string AddinName
    {
      get { return addinName; }
      set { addinName = value; }
    }

    [Browsable(true)]
    [Description("Returns or sets a value specifying whether the add-in is registered for all users on the current PC.")]
    [DefaultValue("")]
    public virtual bool RegisterForAllUsers
    {
      get { return registerForAllUsers; }
      set
      {
        registerForAllUsers = value;
        // At run time only the field is stored; the manifest is touched only in the designer, and
        // only when a designer host, an AddinModuleDesigner and the manifest file under the
        // project's Loader folder are all found.
        if (base.DesignMode)
        {
          IDesignerHost designerHost = GetService(typeof(IDesignerHost)) as IDesignerHost;
          if (designerHost != null)
          {
            AddinModuleDesigner designer =
              designerHost.GetDesigner(this) as AddinModuleDesigner;
            if (designer != null)
            {
              string projectFolder = designer.GetProjectFolder();
              string manifest = Path.Combine(projectFolder, @"Loader\adxloader.dll.manifest");
              if (File.Exists(manifest))
              {
                try
                {
                  // load the content of the manifest
                  XmlDocument xmlDoc = new XmlDocument();
                  XmlTextReader xr = null;
                  try
                  {
                    xr = new XmlTextReader(manifest);
                    // With the resolver set to null, the reader does not fetch external DTDs or
                    // entities while it loads the manifest.
                    xr.XmlResolver = null;
                    xmlDoc.Load(xr);
                  }
                  finally
                  {
                    // The reader is closed before any writing, because the same file is opened
                    // again for output further down.
                    if (xr != null)
                      xr.Close();
                  }
                  XmlNodeList lst = xmlDoc.GetElementsByTagName("loaderSettings");
                  if (lst.Count > 0)
                  {
                    // Only the first loaderSettings element is updated if the manifest contains
                    // several.
                    XmlNode loaderSettings = lst[0];
                    // create attribute 'privileges'
                    bool save = false;
                    XmlNode privileges = loaderSettings.Attributes.GetNamedItem("privileges");
                    if (privileges == null)
                    {
                      privileges = xmlDoc.CreateAttribute("privileges");
                      // Maps the flag to the attribute text: true gives "administrator", false
                      // gives "user".
                      privileges.Value = registerForAllUsers ? "administrator" : "user";
                      loaderSettings.Attributes.Append(privileges as XmlAttribute);
                      save = true;
                    }
                    else
                    {
                      string attrValue = privileges.Value;
                      // The existing value is compared through Globals.CompareOBDELIXStrings, so a
                      // stored value that this helper treats as equal is left as it is.
                      if (!Globals.CompareOBDELIXStrings(attrValue, registerForAllUsers ? "administrator" : "user"))
                      {
                        privileges.Value = registerForAllUsers ? "administrator" : "user";
                        save = true;
                      }
                    }

                    // update and save
                    if (save)
                    {
                      XmlTextWriter xtw = null;
                      try
                      {
                        // XmlTextWriter truncates and rewrites the whole manifest as UTF-8 with
                        // indentation, not just the changed attribute.
                        xtw = new XmlTextWriter(manifest, Encoding.UTF8);
                        xtw.Formatting = Formatting.Indented;
                        xmlDoc.WriteTo(xtw);
                        xtw.Flush();
                      }
                      finally
                      {
                        if (xtw != null)
                          xtw.Close();
                      }
                    }
                  }
                  else
                    throw new XmlException("The 'loaderSettings' element doesn't exist in the 'adxloader.dll.manifest' file.");
                }
                catch(Exception E)
                {
                  // Every failure in this block is shown to the designer user in a message box
                  // rather than thrown, and that includes the XmlException for a missing
                  // loaderSettings element.
                  System.Windows.Forms.MessageBox.Show(E.Message, E.Source,
                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
              }
            }
          }
        }
      }
    }

    /// <ADDINAUTOGENREGION>
    /// Returns the ProgID for the specified AddIn object.
    /// </ADDINAUTOGENREGION>
    public string GetProgID()
    {
      // When no shim ProgID is set, the class's own ProgId attribute is used; if neither exists,
      // the empty shimProgID is returned.
      if (shimProgID == string.Empty)
      {
        foreach (Attribute attribute in this.GetType().GetCustomAttributes(false))
        {
          // The attribute is matched by full type name through CompareOBDELIXStrings, and the
          // first match is returned at once.
          if (Globals.CompareOBDELIXStrings(attribute.GetType().FullName, "System.Runtime.InteropServices.ProgIdAttribute"))
          {
            System.Runtime.InteropServices.ProgIdAttribute progIDAttribute
              = (System.Runtime.InteropServices.ProgIdAttribute)attribute;
            return progIDAttribute.Value;
          }
        }
      }
      return shimProgID;
    }

    /// <ADDINAUTOGENREGION>
    /// Returns or sets the ProgID of the shim.
    /// </ADDINAUTOGENREGION>
    [Browsable(false)]
    [ObsoleteAttribute("The 'ShimProgID' property is deprecated in the current ObroVik version. Please use the ObroVik Loader as a shim for your ObroVik project.", false)]
    [Description("Returns or sets the ProgID of a shim.")]
    [DefaultValue("")]
    public string ShimProgID
    {
      get { return shimProgID; }
      set { shimProgID = value; }
    }
    #endregion

    /// <ADDINAUTOGENREGION>
    /// Returns or sets an ImageList that will be used for adding icons to command bar buttons.
    /// </ADDINAUTOGENREGION>
    [Browsable(true)]
    [Description("Returns or sets an ImageList that will be used for adding icons to command bar buttons.")]
    [DefaultValue(null)]
    public System.Windows.Forms.ImageList Images
    {
      get { return imageList; }
      set { imageList = value; }
    }

    public void SendMessage(int message, IntPtr wParam, IntPtr lParam)
    {
      // PostMessage queues the message and returns at once, so the handler runs later on the
      // window's thread. nativeWindow must already exist, as it does after HandleShortcuts has
      // been enabled at run time.
      Win32.PostMessage(nativeWindow.Handle, (uint)message, wParam, lParam);
    }

    [Browsable(false)]
    [Description("Returns the caption of the native window.")]
    private string NativeWindowCaption
    {
      get { return nativeCaption; }
    }

    [Browsable(false)]
    [Description("Returns the handle of the native window.")]
    private IntPtr NativeWindowHandle
    {
      get
      {
        // Returns IntPtr.Zero while no message window exists, for example before shortcuts are
        // enabled or in design mode.
        if (nativeWindow != null)
          return nativeWindow.Handle;
        return IntPtr.Zero;
      }
    }

    [Browsable(false)]
    [Description("Returns the current Office 2007 color scheme.")]
    public OfficeColorScheme OfficeColorScheme
    {
      // Read-only here; the value is whatever msoColorScheme holds when the getter is called.
      get { return msoColorScheme; }
    }

    [Browsable(true)]
    [Category("Ribbon UI")]
    [Description("Returns or sets a value specifying if the StartFromScratch mode is set. It's a mode that hides almost all of the standard UI.")]
    [DefaultValue(OBDELIXRibbons.msrNone)]
    [Editor(typeof(OBDELIXRibbonsEditor), typeof(System.Drawing.Design.UITypeEditor))]
    [TypeConverter(typeof(OBDELIXRibbonsConvertor))]
    public OBDELIXRibbons StartFromScratch
    {
      get { return startFromScratch; }
      set { startFromScratch = value; }
    }

    [Browsable(true)]
    [Category("Ribbon UI")]
    [Description("Specifies the shared namespace for the add-in.")]
    [DefaultValue("")]
    public string Namespace
    {
      get { return ribbonNamespace; }
      set
      {
        // Spaces become underscores, so "My Add In" is stored as "My_Add_In"; null and empty
        // values both become string.Empty, so the getter never returns null.
        if (value != string.Empty && value != null)
          ribbonNamespace = value.Replace(" ", "_");
        else
          ribbonNamespace = string.Empty;
      }
    }

    /// <summary>
    /// Errors raised by callers are wrapped through OBDELIXExternalException.Wrap, so DoError
    /// receives that wrapper rather than the raw exception.
    /// </summary>
    public void ShowErrorDialog(object sender, Exception e)
    {
      // The exception is wrapped as OBDELIXExternalException before it is passed to DoError.
      DoError(sender, OBDELIXExternalException.Wrap(e));
    }

    [ObsoleteAttribute("The 'CallProxyMethod' method is deprecated in the current ObroVik version. Please access the addin directly using the 'Object' property of the 'Microsoft.Office.Core.COMAddIn' interface.")]
    public static object CallProxyMethod(object proxy, string name, object[] args)
    {
      // Acts only on a remoting transparent proxy. It invokes the proxy's CallMethod member with
      // the method name and the whole args array as its two arguments; a null or non-proxy object
      // gives null.
      if (proxy != null && RemotingServices.IsTransparentProxy(proxy))
        return proxy.GetType().InvokeMember("CallMethod", BindingFlags.InvokeMethod, null, proxy,
          new object[] { name, args });
      return null;
    }

    [ObsoleteAttribute("The 'CallProxyMethod0' method is deprecated in the current ObroVik version. Please access the addin directly using the 'Object' property of the 'Microsoft.Office.Core.COMAddIn' interface.")]
    public static object CallProxyMethod0(object proxy, string name)
    {
      // Same pattern with CallMethod0 and the method name only.
      if (proxy != null && RemotingServices.IsTransparentProxy(proxy))
        return proxy.GetType().InvokeMember("CallMethod0", BindingFlags.InvokeMethod, null, proxy,
          new object[] { name });
      return null;
    }

    [ObsoleteAttribute("The 'CallProxyMethod1' method is deprecated in the current ObroVik version. Please access the addin directly using the 'Object' property of the 'Microsoft.Office.Core.COMAddIn' interface.")]
    public static object CallProxyMethod1(object proxy, string name, object arg)
    {
      // Same pattern with CallMethod1, passing the name and one argument.
      if (proxy != null && RemotingServices.IsTransparentProxy(proxy))
        return proxy.GetType().InvokeMember("CallMethod1", BindingFlags.InvokeMethod, null, proxy,
          new object[] { name, arg });
      return null;
    }

    [ObsoleteAttribute("The 'CallProxyMethod2' method is deprecated in the current ObroVik version. Please access the addin directly using the 'Object' property of the 'Microsoft.Office.Core.COMAddIn' interface.")]
    public static object CallProxyMethod2(object proxy, string name, object arg1, object arg2)
    {
      // Same pattern with CallMethod2, passing the name and two arguments.
      if (proxy != null && RemotingServices.IsTransparentProxy(proxy))
        return proxy.GetType().InvokeMember("CallMethod2", BindingFlags.InvokeMethod, null, proxy,
          new object[] { name, arg1, arg2 });
      return null;
    }

    [ObsoleteAttribute("The 'CallProxyMethod3' method is deprecated in the current ObroVik version. Please access the addin directly using the 'Object' property of the 'Microsoft.Office.Core.COMAddIn' interface.")]
    public static object CallProxyMethod3(object proxy, string name, object arg1, object arg2, object arg3)
    {
      // Same pattern with CallMethod3, passing the name and three arguments.
      if (proxy != null && RemotingServices.IsTransparentProxy(proxy))
        return proxy.GetType().InvokeMember("CallMethod3", BindingFlags.InvokeMethod, null, proxy,
          new object[] { name, arg1, arg2, arg3 });
      return null;
    }

    [ObsoleteAttribute("The 'CallProxyMethod4' method is deprecated in the current ObroVik version. Please access the addin directly using the 'Object' property of the 'Microsoft.Office.Core.COMAddIn' interface.")]
    public static object CallProxyMethod4(object proxy, string name, object arg1, object arg2, object arg3, object arg4)
    {
      // Same pattern with CallMethod4, passing the name and four arguments.
      if (proxy != null && RemotingServices.IsTransparentProxy(proxy))
        return proxy.GetType().InvokeMember("CallMethod4", BindingFlags.InvokeMethod, null, proxy,
          new object[] { name, arg1, arg2, arg3, arg4 });
      return null;
    }

    [ObsoleteAttribute("The 'CallProxyMethod5' method is deprecated in the current ObroVik version. Please access the addin directly using the 'Object' property of the 'Microsoft.Office.Core.COMAddIn' interface.")]
    public static object CallProxyMethod5(object proxy, string name, object arg1, object arg2, object arg3, object arg4, object arg5)
    {
      // Same pattern with CallMethod5, passing the name and five arguments.
      if (proxy != null && RemotingServices.IsTransparentProxy(proxy))
        return proxy.GetType().InvokeMember("CallMethod5", BindingFlags.InvokeMethod, null, proxy,
          new object[] { name, arg1, arg2, arg3, arg4, arg5 });
      return null;
    }

    [ObsoleteAttribute("The 'GetProxyProperty' method is deprecated in the current ObroVik version. Please access the addin directly using the 'Object' property of the 'Microsoft.Office.Core.COMAddIn' interface.")]
    public static object GetProxyProperty(object proxy, string name, object[] index)
    {
      // Invokes the proxy's GetProperty member with the property name and the index array; a null
      // or non-proxy object gives null.
      if (proxy != null && RemotingServices.IsTransparentProxy(proxy))
        return proxy.GetType().InvokeMember("GetProperty", BindingFlags.GetProperty, null, proxy,
          new object[] { name, index });
      return null;
    }

    [ObsoleteAttribute("The 'GetProxyProperty' method is deprecated in the current ObroVik version. Please access the addin directly using the 'Object' property of the 'Microsoft.Office.Core.COMAddIn' interface.")]
    public static object GetProxyProperty(object proxy, string name)
    {
      // Overload without an index: only the property name is passed to GetProperty.
      if (proxy != null && RemotingServices.IsTransparentProxy(proxy))
        return proxy.GetType().InvokeMember("GetProperty", BindingFlags.GetProperty, null, proxy,
          new object[] { name });
      return null;
    }

    [ObsoleteAttribute("The 'SetProxyProperty' method is deprecated in the current ObroVik version. Please access the addin directly using the 'Object' property of the 'Microsoft.Office.Core.COMAddIn' interface.")]
    public static void SetProxyProperty(object proxy, string name, object value)
    {
      // Invokes SetProperty with name and value; nothing happens for a null or non-proxy object,
      // and no result is returned.
      if (proxy != null && RemotingServices.IsTransparentProxy(proxy))
        proxy.GetType().InvokeMember("SetProperty", BindingFlags.SetProperty, null, proxy,
          new object[] { name, value });
    }

    [ObsoleteAttribute("The 'SetProxyProperty' method is deprecated in the current ObroVik version. Please access the addin directly using the 'Object' property of the 'Microsoft.Office.Core.COMAddIn' interface.")]
    public static void SetProxyProperty(object proxy, string name, object value, object[] index)
    {
      // Indexed overload: the index array is passed after the value.
      if (proxy != null && RemotingServices.IsTransparentProxy(proxy))
        proxy.GetType().InvokeMember("SetProperty", BindingFlags.SetProperty, null, proxy,
          new object[] { name, value, index });
    }

    [Browsable(true)]
    [Description("Returns or sets a value specifying if keyboard shortcuts are processed by the add-in.")]
    [DefaultValue(false)]
    public bool HandleShortcuts
    {
      get { return handleShortcuts; }
      set
      {
        // Assigning the current value does nothing, so the hook is not rebuilt needlessly.
        if (handleShortcuts != value)
        {
          handleShortcuts = value;
          // In the designer, or before a host type is known, only the flag is stored, and no hook
          // or window is created.
          if (!this.DesignMode && this.applicationType != OBDELIXOfficeHostApp.ohaUnknown)
          {
            // The old hook and message window are always removed first, so switching on twice in a
            // row cannot leave two hooks installed.
            if (hostWndHook != 0)
            {
              Win32.UnhookWindowsHookEx(hostWndHook);
              hostWndHook = 0;
            }
            if (nativeWindow != null)
            {
              nativeWindow.Dispose();
              nativeWindow = null;
            }
            if (handleShortcuts)
            {
              // The "B" format gives a GUID in braces, so every window created here gets a fresh,
              // unique caption.
              nativeCaption = Guid.NewGuid().ToString("B");
              nativeWindow = new InternalMessaging(nativeCaption, this);
              // Both delegates are kept in fields so that the garbage collector cannot collect
              // them while native code still holds the callback.
              keyboardProc = new Win32.KeyboardHookProc(this.GetMsgProc);
              sendAsyncProc = new Win32.SendAsyncProc(this.SendAsyncProcHandler);
              // A null module handle together with the current OS thread id installs the hook for
              // this thread only; the returned handle is kept so that the next change can unhook
              // it.
              hostWndHook = Win32.SetWindowsHookEx(2, keyboardProc,
                System.IntPtr.Zero, AppDomain.GetCurrentThreadId());
            }
          }
        }
      }
    }

    [Browsable(false)]
    public AppDomain OBDELIXAppDomain
    {
      // Always the domain the module is currently running in.
      get { return System.AppDomain.CurrentDomain; }
    }

    /// <ADDINAUTOGENREGION>
    /// Returns the host connect mode - how the add-in is being loaded.
    /// </ADDINAUTOGENREGION>
    [Browsable(false)]
    public OBDELIXConnectMode ConnectMode
    {
      get { return connectMode; }
    }

    internal OBDELIXDisconnectMode DisconnectMode
    {
      // Internal read-only view of the mode recorded when the host disconnected the add-in.
      get { return disconnectMode; }
    }

    /// <ADDINAUTOGENREGION>
    /// Returns the host application object model.
    /// </ADDINAUTOGENREGION>
    [Browsable(false)]
    public object HostApplication
    {
      get { return applicationObject; }
    }

    /// <ADDINAUTOGENREGION>
    /// Returns the host application name - Excel, Outlook, Word, etc.
    /// </ADDINAUTOGENREGION>
    [Browsable(false)]
    public string HostName
    {
      get { return applicationName; }
    }

    /// <ADDINAUTOGENREGION>
    /// Returns the host application type - OneOf.ohaWord, ohaOutlook, etc.
    /// </ADDINAUTOGENREGION>
    [Browsable(false)]
    public OBDELIXOfficeHostApp HostType
    {
      get { return applicationType; }
    }

    /// <ADDINAUTOGENREGION>
    /// Returns the host application version.
    /// </ADDINAUTOGENREGION>
    [Browsable(false)]
    public string HostVersion
    {
      get { return this.hostVersion; }
    }

    /// <ADDINAUTOGENREGION>
    /// Returns the command bars object of the parent add-in instance.
    /// </ADDINAUTOGENREGION>
    [Browsable(false)]
    public object CommandBarsObj
    {
      get { return this.icmdBars; }
      set
      {
        // The previous command bars object is released before the field is replaced; a value that
        // is not an _ICommandBars is stored as null.
        if (this.icmdBars != null)
          Globals.ReleaseComObject(this.icmdBars);
        this.icmdBars = value as _ICommandBars;
      }
    }

    [Browsable(true)]
    [Description("Returns an OBDELIXTaskPaneCollection collection of custom task panes.")]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
    [Editor(typeof(OBDELIXTaskPaneCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
    public virtual OBDELIXTaskPaneCollection TaskPanes
    {
      get { return taskPanes; }
    }

    [Browsable(true)]
    [Description("Returns an OBDELIXAddinAdditionalModuleCollection collection of additional add-in modules.")]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
    public OBDELIXAddinAdditionalModuleCollection Modules
    {
      get { return modules; }
    }

    /// <ADDINAUTOGENREGION>
    /// Returns the start mode of the add-in.
    /// </ADDINAUTOGENREGION>
    [Browsable(false)]
    public OBDELIXStartMode StartMode
    {
      get { return this.startMode; }
    }

    /// <ADDINAUTOGENREGION>
    /// Returns the host COMAddIn object of the parent add-in instance.
    /// </ADDINAUTOGENREGION>
    [Browsable(false)]
    public object COMAddinObj
    {
      get { return this.comAddinObj; }
    }

    /// <ADDINAUTOGENREGION>
    /// Gets the number of command bars of the parent add-in instance.
    /// </ADDINAUTOGENREGION>
    [Browsable(false)]
    public int CommandBarsCount
    {
      // Counts every entry in cmdByIndex, the same list that the index-based lookups below scan.
      get { return this.cmdByIndex.Count; }
    }

    /// <ADDINAUTOGENREGION>
    /// Returns the host application's registry key.
    /// </ADDINAUTOGENREGION>
    [Browsable(false)]
    public string RegistryKey
    {
      get
      {
        // Stays empty until a host type is known; after that, the key is built from the host type
        // and the ProgID that GetProgID resolves.
        if (applicationType != OBDELIXOfficeHostApp.ohaUnknown)
          return GetRegKey(applicationType, this.GetProgID());
        return string.Empty;
      }
    }

    /// <ADDINAUTOGENREGION>
    /// Returns a command bar by its index in the parent collection.
    /// </ADDINAUTOGENREGION>
    /// <param name="index">An integer representing the command bar index.</param>
    public OBDELIXCommandBar CommandBars(int index)
    {
      // Returns null while obdelixComponents is null or the index is out of range; with three
      // bars, index 3 or -1 gives null.
      if (this.obdelixComponents != null)
      {
        if (index >= 0 && index < this.cmdByIndex.Count)
          return this.cmdByIndex[index] as OBDELIXCommandBar;
      }
      return null;
    }

    /// <ADDINAUTOGENREGION>
    /// Returns a zero-based integer representing the index of the specified command bar.
    /// </ADDINAUTOGENREGION>
    /// <param name="commandBarName">The name of a command bar.</param>
    public int CommandBarIndexByName(string commandBarName)
    {
      // Linear scan in list order, so when names repeat, the lowest index wins; an empty name or
      // no match gives -1.
      if (this.obdelixComponents != null)
      {
        if (commandBarName != string.Empty)
        {
          for (int i = 0; i < this.cmdByIndex.Count; i++)
          {
            OBDELIXCommandBar item = this.cmdByIndex[i] as OBDELIXCommandBar;
            // Entries that are not OBDELIXCommandBar are skipped through the as cast, yet they
            // still count toward the returned index.
            if (item != null && Globals.CompareOBDELIXStrings(item.CommandBarName, commandBarName))
              return i;
          }
        }
      }
      return -1;
    }

    /// <ADDINAUTOGENREGION>
    /// Retrieves the command bar object by its name.
    /// </ADDINAUTOGENREGION>
    /// <param name="commandBarName">The name of a command bar.</param>
    public OBDELIXCommandBar CommandBarByName(string commandBarName)
    {
      // Same scan as CommandBarIndexByName, but it returns the first matching bar itself, or null.
      if (this.obdelixComponents != null)
      {
        if (commandBarName != string.Empty)
        {
          for (int i = 0; i < this.cmdByIndex.Count; i++)
          {
            OBDELIXCommandBar item = this.cmdByIndex[i] as OBDELIXCommandBar;
            if (item != null && Globals.CompareOBDELIXStrings(item.CommandBarName, commandBarName))
              return item;
          }
        }
      }
      return null;
    }

    /// <ADDINAUTOGENREGION>
    /// Retrieves the commandbar object by its tag.
    /// </ADDINAUTOGENREGION>
    /// <param name="commandBarTag">The tag of a command bar.</param>
    public OBDELIXCommandBar CommandBarByTag(string commandBarTag)
    {
      // Matches on CommandBarTag instead of the name; the first match wins, and an empty tag gives
      // null.
      if (this.obdelixComponents != null)
      {
        if (commandBarTag != string.Empty)
        {
          for (int i = 0; i < this.cmdByIndex.Count; i++)
          {
            OBDELIXCommandBar item = this.cmdByIndex[i] as OBDELIXCommandBar;
            if (item != null && Globals.CompareOBDELIXStrings(item.CommandBarTag, commandBarTag))
              return item;
          }
        }
      }
      return null;
    }

    /// <ADDINAUTOGENREGION>
    /// Returns a zero-based integer representing the index of the specified command bar.
    /// </ADDINAUTOGENREGION>
    /// <param name="commandBar">The command bar object</param>
    public int CommandBarIndexOf(OBDELIXCommandBar commandBar)
    {
      // Compares by Equals against each entry and returns the first equal position, or -1 for a
      // null bar or no match.
      if (this.obdelixComponents != null)
      {
        if (commandBar != null)
        {
          for (int i = 0; i < this.cmdByIndex.Count; i++)
          {
            if (this.cmdByIndex[i].Equals(commandBar))
              return i;
          }
        }
      }
      return -1;
    }

    /// <ADDINAUTOGENREGION>
    /// Adds a command bar of the specified type and with the specified name.
    /// </ADDINAUTOGENREGION>
    /// <param name="commandBarType">A Type instance.</param>
    /// <param name="commandBarName">A string representing the command bar name.</param>
    public OBDELIXCommandBar CommandBarAdd(System.Type commandBarType, string commandBarName)
    {
      // Convenience overload that adds the bar floating and passes false for the last argument of
      // the full overload.
      return this.CommandBarAdd(commandBarType, commandBarName,
        OBDELIXMsoBarPosition.obdelixMsoBarFloating, false);
    }
    #endregion
  }

}
