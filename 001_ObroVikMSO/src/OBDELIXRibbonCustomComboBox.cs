namespace ObroVik.MSO {
  /// <summary>
  /// Represents a combobox. 
  /// Derived classes include OBDELIXRibbonComboBox, OBDELIXRibbonEditBox.
  /// </summary>
  [System.ComponentModel.ToolboxItem(false)]
  [System.ComponentModel.DesignTimeVisible(false)]
  [System.Runtime.InteropServices.ComVisible(false)]
  public class OBDELIXRibbonCustomComboBox : OBDELIXRibbonCustomControl {
    #region Event
    private OBDELIXRibbonOnActionChange_EventHandler onChangeHandler;
    /// <summary>
    /// Occurs when the value in the control is changed and committed by the user.
    /// </summary>
    [System.ComponentModel.Description("Occurs when the value in the control is changed and committed by the user.")]
    public event OBDELIXRibbonOnActionChange_EventHandler OnChange {
      // Add and remove lock on the instance, so concurrent subscribe and unsubscribe calls cannot
      // lose a handler. Raising the event in DoInternalAction takes no lock.
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      add { this.onChangeHandler += value; }
      [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
      remove { this.onChangeHandler -= value; }
    }
    #endregion

    private bool disposed = false;

    /// <summary>
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.Container components = null;
    private int maxLength = 0;
    private string sizeString = string.Empty;
    /// <summary>
    /// Kept protected so that OBDELIXRibbonComboBox can expose it as Items. GetItems returns it to the
    /// base class.
    /// </summary>
    protected OBDELIXRibbonControlCollection items = null;
    private bool inUse = false;

    #region Constructors
    /// <summary>
    /// Creates a new instance with a container
    /// </summary>
    public OBDELIXRibbonCustomComboBox(System.ComponentModel.IContainer container) {
      container.Add(this);
      this.InitializeComponent();
    }
    /// <summary>
    /// Creates a new instance
    /// </summary>
    public OBDELIXRibbonCustomComboBox() {
      this.InitializeComponent();
    }
    #endregion

    #region Dispose, InitializeComponent
    /// <summary>
    /// Releases the unmanaged resources used by the component and optionally releases the managed resources
    /// </summary>
    /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
    protected override void Dispose(bool disposing) {
      // The disposed flag makes a second Dispose(true) skip disposing the item collection again.
      // Items are released before the base class runs its own disposal.
      if (disposing && !this.disposed) {
        this.disposed = true;
        this.items.Dispose();
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// The item collection is created for every instance, including edit boxes that never expose
    /// it. This lets Dispose call items.Dispose without a null check.
    /// </summary>
    private void InitializeComponent() {
      this.components = new System.ComponentModel.Container();
      this.items = new OBDELIXRibbonControlCollection(this, 1000);
    }
    #endregion

    #region Visual Studio Properties
    /// <summary>
    /// Ribbon types for which the Ribbon control will be shown.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.TypeConverter(typeof(OBDELIXRibbonsConvertor))]
    [System.ComponentModel.Editor(typeof(OBDELIXRibbonsEditor), typeof(System.Drawing.Design.UITypeEditor))]
    [System.ComponentModel.Description("Ribbon types for which the Ribbon control will be shown.")]
    [System.ComponentModel.DefaultValue(OBDELIXRibbons.msrOutlookMailRead | OBDELIXRibbons.msrOutlookMailCompose | OBDELIXRibbons.msrExcelWorkbook | OBDELIXRibbons.msrWordDocument | OBDELIXRibbons.msrAccessDatabase | OBDELIXRibbons.msrPowerPointPresentation)]
    public OBDELIXRibbons Ribbons {
      // Most designer properties store their values in AsRibbon. MaxLength and SizeString are the
      // only ones held in this class.
      get { return this.AsRibbon.Ribbons; }
      set { this.AsRibbon.Ribbons = value; }
    }
    /// <summary>
    /// A string value representing the control's Id.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("A string value representing the control's Id.")]
    [System.ComponentModel.DefaultValue("")]
    public string Id {
      get { return this.AsRibbon.Id; }
      set { this.AsRibbon.Id = value; }
    }
    /// <summary>
    /// A string value representing the Id of a built-in Ribbon control.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("A string value representing the Id of a built-in Ribbon control.")]
    [System.ComponentModel.DefaultValue("")]
    public string IdMso {
      get { return this.AsRibbon.IdMso; }
      set { this.AsRibbon.IdMso = value; }
    }
    /// <summary>
    /// Specifies the index of an image in an Imagelist that supplies images for the control.
    /// </summary>
    [System.ComponentModel.Editor(typeof (OBDELIXImageIndexEditor), typeof (System.Drawing.Design.UITypeEditor))]
    [System.ComponentModel.TypeConverter(typeof (AdvancedImageIndexConverter))]
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("Specifies the index of an image in an Imagelist that supplies images for the control.")]
    [System.ComponentModel.DefaultValue(-1)]
    [System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)]
    public int Image {
      get { return this.AsRibbon.Image; }
      set { this.AsRibbon.Image = value; }
    }
    /// <summary>
    /// Returns or sets the button image color to be transparent when the bitmap is drawn.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("Returns or sets the button image color to be transparent when the bitmap is drawn.")]
    public System.Drawing.Color ImageTransparentColor {
      get { return this.AsRibbon.ImageTransparentColor; }
      set { this.AsRibbon.ImageTransparentColor = value; }
    }
    /// <summary>
    /// The ImageList component providing images for the control.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("The ImageList component providing images for the control.")]
    [System.ComponentModel.DefaultValue(null)]
    [System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)]
    public System.Windows.Forms.ImageList ImageList {
      get { return this.AsRibbon.ImageList; }
      set { this.AsRibbon.ImageList = value; }
    }
    /// <summary>
    /// The Id of a built-in image.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("The Id of a built-in image.")]
    [System.ComponentModel.DefaultValue("")]
    [System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)]
    public string ImageMso {
      get { return this.AsRibbon.ImageMso; }
      set { this.AsRibbon.ImageMso = value; }
    }
    /// <summary>
    /// The control will be inserted after a built-in Ribbon control identified by the IdMso specified in this property.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("The control will be inserted after a built-in Ribbon control identified by the IdMso specified in this property.")]
    [System.ComponentModel.DefaultValue("")]
    [System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)]
    public string InsertAfterIdMso {
      get { return this.AsRibbon.InsertAfterIdMso; }
      set { this.AsRibbon.InsertAfterIdMso = value; }
    }
    /// <summary>
    /// The control will be inserted after a custom Ribbon control identified by the Id specified in this property.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("The control will be inserted after a custom Ribbon control identified by the Id specified in this property.")]
    [System.ComponentModel.DefaultValue("")]
    [System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)]
    public string InsertAfterId {
      get { return this.AsRibbon.InsertAfterId; }
      set { this.AsRibbon.InsertAfterId = value; }
    }
    /// <summary>
    /// The control will be inserted before a built-in Ribbon control identified by the IdMso specified in this property.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("The control will be inserted before a built-in Ribbon control identified by the IdMso specified in this property.")]
    [System.ComponentModel.DefaultValue("")]
    [System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)]
    public string InsertBeforeIdMso {
      get { return this.AsRibbon.InsertBeforeIdMso; }
      set { this.AsRibbon.InsertBeforeIdMso = value; }
    }
    /// <summary>
    /// The control will be inserted before a custom Ribbon control identified by the Id specified in this property.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("The control will be inserted before a custom Ribbon control identified by the Id specified in this property.")]
    [System.ComponentModel.DefaultValue("")]
    [System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)]
    public string InsertBeforeId {
      get { return this.AsRibbon.InsertBeforeId; }
      set { this.AsRibbon.InsertBeforeId = value; }
    }
    /// <summary>
    /// The caption string of the control.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("The caption string of the control.")]
    [System.ComponentModel.DefaultValue("")]
    public string Caption {
      get { return this.AsRibbon.Caption; }
      set { this.AsRibbon.Caption = value; }
    }
    /// <summary>
    /// True if the caption is visible.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("True if the caption is visible.")]
    [System.ComponentModel.DefaultValue(true)]
    public bool ShowCaption {
      get { return this.AsRibbon.ShowCaption; }
      set { this.AsRibbon.ShowCaption = value; }
    }
    /// <summary>
    /// Returns or sets the maximum size of the string, in characters, that the user may type in edit box or combo box.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("Returns or sets the maximum size of the string, in characters, that the user may type in edit box or combo box.")]
    [System.ComponentModel.DefaultValue(0)]
    public int MaxLength {
      get { return this.maxLength; }
      set { this.maxLength = value; }
    }
    /// <summary>
    /// A string, such as 'wwwwwwwwww', that determines the size of the control.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("A string, such as 'wwwwwwwwww', that determines the size of the control.")]
    [System.ComponentModel.DefaultValue("")]
    public string SizeString {
      get { return this.sizeString; }
      set { this.sizeString = value; }
    }
    /// <summary>
    /// Returns or sets the text displayed in the control.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("Returns or sets the text displayed in the control.")]
    [System.ComponentModel.DefaultValue("")]
    public string Text {
      get { return this.AsRibbon.Text; }
      set { this.AsRibbon.Text = value; }
    }
    /// <summary>
    /// True if the control is enabled.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("True if the control is enabled.")]
    [System.ComponentModel.DefaultValue(true)]
    public bool Enabled {
      get { return this.AsRibbon.Enabled; }
      set { this.AsRibbon.Enabled = value; }
    }
    /// <summary>
    /// True if the control is visible.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("True if the control is visible.")]
    [System.ComponentModel.DefaultValue(true)]
    public bool Visible {
      get { return this.AsRibbon.Visible; }
      set { this.AsRibbon.Visible = value; }
    }
    /// <summary>
    /// The text string shown when the user moves the mouse pointer over the control.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("The text string shown when the user moves the mouse pointer over the control.")]
    [System.ComponentModel.DefaultValue("")]
    public string SuperTip {
      get { return this.AsRibbon.SuperTip; }
      set { this.AsRibbon.SuperTip = value; }
    }
    /// <summary>
    /// The text string shown when the user moves the mouse pointer over the control.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("The text string shown when the user moves the mouse pointer over the control.")]
    [System.ComponentModel.DefaultValue("")]
    public string ScreenTip {
      get { return this.AsRibbon.ScreenTip; }
      set { this.AsRibbon.ScreenTip = value; }
    }
    /// <summary>
    /// Returns or sets a string value indicating the key or key combination to be pressed on the keyboard in order to access the control.
    /// </summary>
    [System.ComponentModel.Browsable(true)]
    [System.ComponentModel.Description("Returns or sets a string value indicating the key or key combination to be pressed on the keyboard in order to access the control.")]
    [System.ComponentModel.DefaultValue("")]
    public string KeyTip {
      get { return this.AsRibbon.KeyTip; }
      set { this.AsRibbon.KeyTip = value; }
    }
    #endregion

    #region Protected Methods
    /// <summary>
    /// Stores the committed text first, so the value is kept even when no handler is attached or
    /// the event is suppressed. The inUse flag blocks re-entry: if a handler causes another change
    /// while it runs, OnChange is not raised again. An exception from a handler is wrapped and
    /// passed to the module's DoError, not to the host. The finally clears the flag, so a handler
    /// that throws does not silence later changes.
    /// </summary>
    protected override void DoInternalAction(OBDELIXRibbonOnActionEventArgs e) {
      this.textValue = e.Text;
      if (this.onChangeHandler != null && !this.inUse) {
        this.inUse = true;
        try {
          this.onChangeHandler(this, e.Control, e.Text);
        }
        catch (System.Exception ex) {
          this.AsRibbon.OBDELIXModule.DoError(this, ObroVik.MSO.OBDELIXExternalException.Wrap(ex));
        }
        finally {
          this.inUse = false;
        }
      }
    }

    protected override string GetXmlType() {
      return "customComboBox";
    }

    /// <summary>
    /// Builds the ribbon markup attributes in one of two ways. When IdMso is set, the control
    /// refers to a built-in control and gets fixed values. Otherwise it gets an id and callback
    /// names, so the host asks for label, text and state at run time. SortedList keys are unique,
    /// and a later assignment to the same key overwrites the earlier one. Derived classes add their
    /// keys to this same list.
    /// </summary>
    protected override System.Collections.SortedList GetAttributes() {
      System.Collections.SortedList attributes = new System.Collections.SortedList();

      var ot = this.AsRibbon;

      if (this.IdMso != string.Empty) {
        attributes["idMso"] = ot.IdMso;
        // When the owning control is also built-in, only idMso is emitted. The method returns
        // early here, so neither the insert position nor getVisible is written.
        if (this.AsRibbon.Collection.Owner.AsRibbon.IdMso != string.Empty)
          return attributes;
        if (ot.KeyTip != string.Empty)
          attributes["keytip"] = ot.KeyTip;
        if (ot.Caption != string.Empty)
          attributes["label"] = ot.Caption;
        if (ot.SuperTip != string.Empty)
          attributes["supertip"] = ot.SuperTip;
        if (ot.ScreenTip != string.Empty)
          attributes["screentip"] = ot.ScreenTip;
        attributes["showLabel"] = (ot.ShowCaption) ? "true" : "false";
        attributes["enabled"] = (ot.Enabled) ? "true" : "false";
        if (ot.ImageMso != string.Empty)
          attributes["imageMso"] = ot.ImageMso;
        // In the built-in case only ImageMso decides showImage; the Image index is not used here.
        if (ot.ImageMso != string.Empty)
          attributes["showImage"] = "true";
        else
          attributes["showImage"] = "false";
      }
      else {
        // With a module namespace the id is written qualified, for example Id "cb1" gives idQ
        // "default:cb1". Without one it is written as a plain id.
        if (ot.OBDELIXModule.Namespace != string.Empty)
          attributes["idQ"] = "default:" + ot.Id;
        else
          attributes["id"] = ot.Id;

        // A MaxLength of zero or less leaves the attribute out. Larger values are capped at 1024,
        // so 5000 is written as "1024" and 300 as "300". The property setter accepts any value; it
        // is only limited here.
        if (this.maxLength > 0) {
          if (this.maxLength > 1024)
            attributes["maxLength"] = "1024";
          else
            attributes["maxLength"] = this.maxLength.ToString();
        }
        if (this.sizeString != string.Empty)
          attributes["sizeString"] = this.sizeString;
        if (ot.ImageMso != string.Empty)
          attributes["imageMso"] = ot.ImageMso;
        // Any index of zero or more makes the host request the picture through getImage. showImage
        // is true when either ImageMso or an index is present.
        if (ot.Image >= 0)
          attributes["getImage"] = "getImage_Callback";
        if (ot.ImageMso != string.Empty || ot.Image >= 0)
          attributes["showImage"] = "true";
        else
          attributes["showImage"] = "false";
        // These are callback names that the host calls back by name. They must keep matching the
        // callback methods exposed to the host, including their exact case, such as
        // getSuperTip_Callback.
        attributes["getKeytip"] = "getKeytip_Callback";
        attributes["getLabel"] = "getLabel_Callback";
        attributes["getSupertip"] = "getSuperTip_Callback";
        attributes["getScreentip"] = "getScreenTip_Callback";
        attributes["getShowLabel"] = "getShowLabel_Callback";
        attributes["getEnabled"] = "getEnabled_Callback";
        attributes["getText"] = "getText_Callback";
        attributes["onChange"] = "OnChange_Callback";
      }
      // Only one insert position is emitted. The order of precedence is InsertAfterIdMso, then
      // InsertAfterId, then InsertBeforeIdMso, then InsertBeforeId; any others that are set are
      // ignored.
      if (ot.InsertAfterIdMso != string.Empty)
        attributes["insertAfterMso"] = ot.InsertAfterIdMso;
      else if (ot.InsertAfterId != string.Empty)
        attributes["insertAfterQ"] = ot.InsertAfterId;
      else if (ot.InsertBeforeIdMso != string.Empty)
        attributes["insertBeforeMso"] = ot.InsertBeforeIdMso;
      else if (ot.InsertBeforeId != string.Empty)
        attributes["insertBeforeQ"] = ot.InsertBeforeId;
      // getVisible is written in both branches, unless the early return above was taken.
      attributes["getVisible"] = "getVisible_Callback";

      return attributes;
    }

    /// <summary>
    /// The control has no root of its own; it uses the root of the control that owns its
    /// collection.
    /// </summary>
    protected override OBDELIXRibbonCustomControl GetRoot() {
      return this.AsRibbon.Collection.Owner.AsRibbon.Root;
    }

    /// <summary>
    /// Returns null because this control has no child controls. Its entries come through GetItems
    /// instead.
    /// </summary>
    protected override OBDELIXRibbonControlCollection GetControls() {
      return null;
    }

    protected override OBDELIXRibbonControlCollection GetItems() {
      return this.items;
    }
    #endregion
  }
}
