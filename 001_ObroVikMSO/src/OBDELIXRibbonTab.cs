/*
 * Represents a Ribbon tab, which is its own root and owns a control collection that accepts only
 * groups. The collection is built with a fixed limit that the tab also reports as
 * ControlsRestricted. The tab's properties expose the base class's interface state to the
 * designer, mostly by forwarding through AsRibbon. Shared and Controls are the exceptions and read
 * this class's own fields. Building the XML attributes branches on Shared, and disposing the tab
 * disposes its control collection before the base removes it from its owner.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Drawing.Design;
using System.Drawing;

namespace ObroVik.MSO
{
	[ToolboxBitmap(typeof(OBDELIXRibbonTab), "RibbonTab.bmp"), DesignTimeVisible(true), ComVisible(false), ToolboxItem(false)]
  public sealed class OBDELIXRibbonTab : ObroVik.MSO.OBDELIXRibbonCustomControl
  {
    private bool disposed = false;
    /// <summary>
    /// Passed to the collection constructor and returned by GetControlsRestricted, so both places
    /// see one value.
    /// </summary>
    private int collectionRestricted = 1000;

    private System.ComponentModel.Container components = null;
    private ObroVik.MSO.OBDELIXRibbonControlCollection controls = null;
    private bool shared = false;

    /// <summary>
    /// Only groups may be added directly to a tab; the base check compares exact types, so a
    /// subclass of the group type would not match.
    /// </summary>
    private System.Type[] allowedTypes = new System.Type[] { typeof(ObroVik.MSO.OBDELIXRibbonGroup) };

    public OBDELIXRibbonTab(IContainer container)
		{
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
			container.Add(this);
			InitializeComponent();
		}

    public OBDELIXRibbonTab()
		{
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
			InitializeComponent();
		}

    /// <summary> 
    /// Required method for Designer support - do not modify 
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      this.controls = new OBDELIXRibbonControlCollection(this, this.collectionRestricted);
    }

    /// <summary>
    /// The child collection is disposed first; base.Dispose then removes the tab from its own
    /// owning collection if it has one.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
     
      if (disposing && !this.disposed)
      {
        this.disposed = true;

        this.controls.Dispose();
      }

      base.Dispose(disposing);
    }

    /// <summary>
    /// A plain field: changing it does not invalidate, and the new form is used the next time
    /// attributes are built.
    /// </summary>
    [BrowsableAttribute(true),
    DescriptionAttribute("Specifies if the control belongs to the 'shared' namespace."),
      DefaultValue(false)]
    public bool Shared
    {
        get { return this.shared; }
        set { this.shared = value;}
    }

    /// <summary>
    /// At runtime the base setter pushes the mask to every group and on to their children.
    /// </summary>
    [BrowsableAttribute(true), DefaultValue(OBDELIXRibbons.msrOutlookMailRead |
        OBDELIXRibbons.msrOutlookMailCompose |
        OBDELIXRibbons.msrExcelWorkbook |
        OBDELIXRibbons.msrWordDocument |
        OBDELIXRibbons.msrAccessDatabase |
        OBDELIXRibbons.msrPowerPointPresentation),
        TypeConverter(typeof(OBDELIXRibbonsConvertor)), 
        Editor(typeof(OBDELIXRibbonsEditor), typeof(UITypeEditor)), 
        Description("Ribbon types for which the Ribbon control will be shown.")]
    public OBDELIXRibbons Ribbons
    {
      get { return this.AsRibbon.Ribbons; }
      set { this.AsRibbon.Ribbons = value; }
    }

    [BrowsableAttribute(true), DescriptionAttribute("A string value representing the control's Id."), DefaultValue("")]
    public String Id
    {
      get { return this.AsRibbon.Id; }
      set { this.AsRibbon.Id = value; }
    }

    [BrowsableAttribute(true), DescriptionAttribute("A string value representing the Id of a built-in Ribbon control."), DefaultValue("")]
    public String IdMso
    {
      get { return this.AsRibbon.IdMso; }
      set { this.AsRibbon.IdMso = value; }
    }

    /// <summary>
    /// RefreshProperties.All makes the property grid reread every value, so the three positions
    /// cleared by this setter show as empty at once.
    /// </summary>
    [BrowsableAttribute(true), RefreshProperties(RefreshProperties.All), Description("The control will be inserted after a built-in Ribbon control identified by the IdMso specified in this property."), DefaultValue("")]
    public String InsertAfterIdMso
    {
      get { return this.AsRibbon.InsertAfterIdMso; }
      set { this.AsRibbon.InsertAfterIdMso = value; }
    }

    [BrowsableAttribute(true), RefreshProperties(RefreshProperties.All), Description("The control will be inserted after a custom Ribbon control identified by the Id specified in this property."), DefaultValue("")]
    public String InsertAfterId
    {
      get { return this.AsRibbon.InsertAfterId; }
      set { this.AsRibbon.InsertAfterId = value; }
    }

    [BrowsableAttribute(true), RefreshProperties(RefreshProperties.All), Description("The control will be inserted before a built-in Ribbon control identified by the IdMso specified in this property."), DefaultValue("")]
    public String InsertBeforeIdMso
    {
      get { return this.AsRibbon.InsertBeforeIdMso; }
      set { this.AsRibbon.InsertBeforeIdMso = value; }
    }

    [BrowsableAttribute(true), RefreshProperties(RefreshProperties.All), Description("The control will be inserted before a custom Ribbon control identified by the Id specified in this property."), DefaultValue("")]
    public String InsertBeforeId
    {
      get { return this.AsRibbon.InsertBeforeId; }
      set { this.AsRibbon.InsertBeforeId = value; }
    }

    [BrowsableAttribute(true), Description("The caption string of the control."), DefaultValue("")]
    public String Caption
    {
      get { return this.AsRibbon.Caption; }
      set { this.AsRibbon.Caption = value; }
    }

    /// <summary>
    /// Stored trimmed through the base setter, which does not invalidate the ribbon.
    /// </summary>
    [BrowsableAttribute(true), Editor(typeof(OBDELIXRibbonContextEditor), typeof(UITypeEditor)), TypeConverter(typeof(OBDELIXRibbonContextConverter)), Description("The contextual tab set the tab will be shown for."), DefaultValue("")]
    public String Context
    {
      get { return this.AsRibbon.Context; }
      set { this.AsRibbon.Context = value; }
    }

    /// <summary>
    /// Content serialisation makes the designer write the collection's children instead of
    /// replacing the collection. The property is read-only, and the collection is created once in
    /// InitializeComponent.
    /// </summary>
    [BrowsableAttribute(true),
    Editor(typeof(OBDELIXRibbonCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)),
    Description("Controls of the ribbon tab."),
      DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
      TypeConverter(typeof(OBDELIXRibbonControlCollectionConverter))]
    public ObroVik.MSO.OBDELIXRibbonControlCollection Controls
    {
      get { return this.controls; }
    }

    [BrowsableAttribute(true),
    Description("True if the control is visible."),
      DefaultValue(true)]
    public bool Visible
    {
      get { return this.AsRibbon.Visible; }
      set { this.AsRibbon.Visible = value; }
    }

    [BrowsableAttribute(true),
    Description("Returns or sets a string value indicating the key or key combination to be pressed on the keyboard in order to access the control."),
      DefaultValue("")]
    public string KeyTip
    {
      // The base setter trims the value and keeps at most three characters.
      get { return this.AsRibbon.KeyTip; }
      set { this.AsRibbon.KeyTip = value; }
    }

    protected override ObroVik.MSO.OBDELIXRibbonControlCollection GetControls()
    {
      return this.controls;
    }
    protected override ObroVik.MSO.OBDELIXRibbonControlCollection GetItems()
    {
      return null;
    }
    protected override string GetXmlType()
    {
      return "tab";
    }
    /// <summary>
    /// A shared tab writes fixed visible, keytip and label values and a "shared:" qualified id. A
    /// non-shared tab gets visibility, keytip and label through callbacks. If IdMso is set, it
    /// writes only idMso and no insert position. Both branches read OBDELIXModule.Namespace, so a
    /// module must be attached before attributes are built.
    /// </summary>
    protected override System.Collections.SortedList GetAttributes()
    {
      System.Collections.SortedList attributes = new System.Collections.SortedList();

      // Id and OBDELIXModule are explicit interface members and are read through this reference;
      // the other values come through the public properties.
      ObroVik.MSO.IADXRibbonComponent control = this.AsRibbon;
      if (this.shared)
      {
        attributes["visible"] = this.Visible ? "true" : "false";

          // Qualified ids are written only when the module has a namespace; with an empty
          // namespace the plain id attribute is used instead.
          if (control.OBDELIXModule.Namespace != string.Empty)
            attributes["idQ"] = "shared:" + control.Id;
          else
            attributes["id"] = control.Id;

          // The position setters leave at most one position non-empty, so at most one insert
          // attribute is written, and none when all are empty; custom positions use the qualified
          // Q form.
          if (this.InsertAfterIdMso != string.Empty)
            attributes["insertAfterMso"] = this.InsertAfterIdMso;
          else
            if (this.InsertAfterId != string.Empty)
              attributes["insertAfterQ"] = this.InsertAfterId;
            else
              if (this.InsertBeforeIdMso != string.Empty)
                attributes["insertBeforeMso"] = this.InsertBeforeIdMso;
              else
                if (this.InsertBeforeId != string.Empty)
                  attributes["insertBeforeQ"] = this.InsertBeforeId;

          // An empty key tip or caption is left out rather than written as an empty attribute.
          if (this.KeyTip != string.Empty)
            attributes["keytip"] = this.KeyTip;

          if (this.Caption != string.Empty)
            attributes["label"] = this.Caption;
      }
      else
      {
        // getVisible is written in both default-form cases, including a tab that overrides a
        // built-in one by idMso.
        attributes["getVisible"] = "getVisible_Callback";

          if (this.IdMso != string.Empty)
            attributes["idMso"] = control.IdMso;
          else
          {
            // In the default form a namespace gives a "default:" qualified id, and an empty
            // namespace gives the plain id.
            if (control.OBDELIXModule.Namespace != string.Empty)
              attributes["idQ"] = "default:" + control.Id;
            else
              attributes["id"] = control.Id;

            if (this.InsertAfterIdMso != string.Empty)
              attributes["insertAfterMso"] = this.InsertAfterIdMso;
            else
            if (this.InsertAfterId != string.Empty)
              attributes["insertAfterQ"] = this.InsertAfterId;
            else
            if (this.InsertBeforeIdMso != string.Empty)
              attributes["insertBeforeMso"] = this.InsertBeforeIdMso;
            else
              if (this.InsertBeforeId != string.Empty)
                attributes["insertBeforeQ"] = this.InsertBeforeId;

            // Key tip and label come from callbacks only for a custom tab, and the idMso branch
            // writes neither.
            attributes["getKeytip"] = "getKeytip_Callback";
            attributes["getLabel"] = "getLabel_Callback";
          }
      }

      return attributes; 
    }

    /// <summary>
    /// The tab is the top of its own control tree.
    /// </summary>
    protected override ObroVik.MSO.OBDELIXRibbonCustomControl GetRoot()
    {
      return this;
    }

    protected override int GetControlsRestricted()
    {
      return this.collectionRestricted;
    }

    protected override Type[] GetAllowedTypes()
    {
      return this.allowedTypes;
    }
  }
}
