/*
 * Abstract base for Ribbon components that keeps all their common state: ids, insert position,
 * caption, tips, images, selection and item sizes. This state sits behind explicit
 * IADXRibbonComponent members, and subclasses supply the element name, attributes, root and child
 * collections through abstract Get methods. Most string setters normalise input with CheckValue
 * and then call Invalidate. Invalidate asks the attached module's RibbonUI to refresh either the
 * whole ribbon or just this control by its id. Office actions and menu creation come in through
 * DoAction and DoCreateMenu and are forwarded to virtual hooks. The owning collection is recorded
 * by SetCollection; Invalidate reads it for drop-down owners, and Dispose uses it to remove the
 * control.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Drawing;
namespace ObroVik.MSO
{
  [ToolboxItem(false), ComVisible(false)]
  [Designer(typeof(OBDELIXRibbonComponentDesigner))]
  public abstract class OBDELIXRibbonCustomControl : Component, IADXRibbonComponent
  {
        /// <summary>
        /// Each subclass defines itself through these: GetRoot gives the root control (a tab
        /// returns itself, a command null), GetXmlType the element name, GetAttributes the
        /// attribute names and values, and GetControls and GetItems the child collections or null.
        /// </summary>
        protected abstract ObroVik.MSO.OBDELIXRibbonCustomControl GetRoot();
        protected abstract string GetXmlType();
        protected abstract System.Collections.SortedList GetAttributes();
        protected abstract ObroVik.MSO.OBDELIXRibbonControlCollection GetControls();
        protected abstract ObroVik.MSO.OBDELIXRibbonControlCollection GetItems();

        private bool disposed = false;


        /// <summary>
        /// The default mask combines six ribbon types; subclasses declare the same combination as
        /// the DefaultValue of their Ribbons property, so both must match for the designer to skip
        /// serialising unchanged values.
        /// </summary>
        private ObroVik.MSO.OBDELIXRibbons ribbons = ObroVik.MSO.OBDELIXRibbons.msrOutlookMailRead |
          ObroVik.MSO.OBDELIXRibbons.msrOutlookMailCompose | 
          ObroVik.MSO.OBDELIXRibbons.msrExcelWorkbook |
          ObroVik.MSO.OBDELIXRibbons.msrWordDocument |
          ObroVik.MSO.OBDELIXRibbons.msrAccessDatabase | 
          ObroVik.MSO.OBDELIXRibbons.msrPowerPointPresentation;
        /// <summary>
        /// At most one of these four position fields is non-empty once set through the interface,
        /// because each position setter clears the other three.
        /// </summary>
        private string insertAfterIdMso = string.Empty;
        private string insertAfterId = string.Empty;
        private string insertBeforeIdMso = string.Empty;
        private string insertBeforeId = string.Empty;
        private ObroVik.MSO.OBDELIXRibbonControlCollection collection = null;
        private ObroVik.MSO.OBDELIXAddinModule obdelixModule = null;
        private string id = string.Empty;
        private string idMso = string.Empty;
        private string keytip = string.Empty;
        private string caption = string.Empty;
        private bool visible = true;
        private string supertip = string.Empty;
        private string screentip = string.Empty;
        /// <summary>
        /// Index into imageList, where -1 means no index; Image and ImageMso exclude each other,
        /// and setting one clears the other.
        /// </summary>
        private int image = -1;
        private Color imageTransparentColor = Color.Transparent;
        private System.Windows.Forms.ImageList imageList = null;
        private string imageMso = string.Empty;
        private string description = string.Empty;
        private bool enabled = true;
        private bool showCaption = true;
        private ObroVik.MSO.OBDELIXRibbonXControlSize size = ObroVik.MSO.OBDELIXRibbonXControlSize.Regular;
        private bool pressed = false;
        protected string textValue = string.Empty;

        /// <summary>
        /// selectedIndex and selectedId are alternative selectors; setting either one through its
        /// interface property resets the other to -1 or empty.
        /// </summary>
        protected int selectedIndex = -1;
        protected string selectedId = string.Empty;


        private int itemHeight = -1;
        private int itemWidth = -1;

        private string context = string.Empty;

        private string title = string.Empty;

        private int tag = default(int);

    public OBDELIXRibbonCustomControl(IContainer container)
		{
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
			container.Add(this);
			InitializeComponent();
		}

    public OBDELIXRibbonCustomControl()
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
		}



    /// <summary>
    /// Taking the control out of its owning collection on dispose stops the collection from keeping
    /// a disposed control; the flag makes any later Dispose skip the removal.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing && !this.disposed)
      {
        this.disposed = true;

        if (this.collection != null)
          this.collection.Remove(this);
      }
      base.Dispose(disposing);
    }

    [BrowsableAttribute(true), Description("Returns or sets the custom value associated with the Ribbon control."), DefaultValue(0)]
    public int Tag
    {
      get { return this.tag; }
      set { this.tag = value; }
    }

    #region IADXRibbonComponent Members

    /// <summary>
    /// The setter cascades the mask to each direct child through the child's own setter, which
    /// cascades further. For example, setting it on a tab reaches its groups and their buttons at
    /// runtime. In design mode only this control changes, and the setter never invalidates the
    /// ribbon.
    /// </summary>
    ObroVik.MSO.OBDELIXRibbons IADXRibbonComponent.Ribbons 
    {
      get
      {
        return this.ribbons;
      }
      set 
      {
        this.ribbons = value;
        if (!this.DesignMode && this.AsRibbon.Controls != null)
        {
          for (int i = 0; i < this.AsRibbon.Controls.Count; i++)
          {
            this.AsRibbon.Controls[i].AsRibbon.Ribbons = this.ribbons;
          }
        }
      }
    }
     
    /// <summary>
    /// Null or empty input is ignored and keeps the previous Id, while other input is trimmed, so a
    /// whitespace-only value still leaves an empty Id; no invalidation follows.
    /// </summary>
    String IADXRibbonComponent.Id 
    {
      get {return this.id;}
      set 
      {
        if (value != string.Empty && value != null)
          this.id = value.Trim();
      }
    }

    String IADXRibbonComponent.IdMso 
    {
      get {return this.idMso;}
      set {this.idMso = this.CheckValue(value);}
    }

    /// <summary>
    /// Each position setter clears the other three, so the last one assigned wins even when its
    /// value is empty; for example, assigning "" to InsertAfterIdMso wipes an earlier
    /// InsertBeforeId.
    /// </summary>
    String IADXRibbonComponent.InsertAfterIdMso 
    {
      get {return this.insertAfterIdMso;}
      set 
      {
        this.insertAfterIdMso = this.CheckValue(value);
        this.insertAfterId = string.Empty;
        this.insertBeforeIdMso = string.Empty;
        this.insertBeforeId = string.Empty;
        this.Invalidate();
      }
    }

    String IADXRibbonComponent.InsertAfterId 
    {
      get {return this.insertAfterId;}
      set 
      {
        this.insertAfterId = this.CheckValue(value);
        this.insertAfterIdMso = string.Empty;
        this.insertBeforeIdMso = string.Empty;
        this.insertBeforeId = string.Empty;
        this.Invalidate();
      }
    }

    String IADXRibbonComponent.InsertBeforeIdMso 
    {
      get {return this.insertBeforeIdMso;}
      set 
      {
        this.insertBeforeIdMso = this.CheckValue(value);
        this.insertAfterId = string.Empty;
        this.insertAfterIdMso = string.Empty;
        this.insertBeforeId = string.Empty;
        this.Invalidate();
      }
    }

    String IADXRibbonComponent.InsertBeforeId 
    {
      get {return this.insertBeforeId;}
      set 
      {
        this.insertBeforeId = this.CheckValue(value);
        this.insertBeforeIdMso = string.Empty;
        this.insertAfterId = string.Empty;
        this.insertAfterIdMso = string.Empty;
        this.Invalidate();
      }
    }

    String IADXRibbonComponent.Caption 
    {
      get {return this.caption;}
      set 
      {
        this.caption = this.CheckValue(value);
        this.Invalidate();
      }
    }

    bool IADXRibbonComponent.Visible 
    {
      get {return this.visible;}
      set 
      {
        this.visible = value;
        this.Invalidate();
      }
    }

    bool IADXRibbonComponent.Enabled 
    {
      get {return this.enabled;}
      set 
      {
        this.enabled = value;
        this.Invalidate();
      }
    }

    bool IADXRibbonComponent.ShowCaption 
    {
      get {return this.showCaption;}
      set 
      {
        this.showCaption = value;
        this.Invalidate();
      }
    }

    /// <summary>
    /// After trimming, a key tip longer than three characters is cut to its first three, so "abcd"
    /// becomes "abc".
    /// </summary>
    String IADXRibbonComponent.KeyTip 
    {
      get {return this.keytip;}
      set 
      {
        this.keytip = this.CheckValue(value);
        if (this.keytip != string.Empty && this.keytip.Length > 3)
          this.keytip = keytip.Substring(0, 3);
        this.Invalidate();
      }
    }

    String IADXRibbonComponent.SuperTip 
    {
      get {return this.supertip;}
      set 
      {
        this.supertip = this.CheckValue(value);
        this.Invalidate();
      }
    }

    String IADXRibbonComponent.ScreenTip 
    {
      get {return this.screentip;}
      set 
      {
        this.screentip = this.CheckValue(value);
        this.Invalidate();
      }
    }

    ObroVik.MSO.OBDELIXRibbonCustomControl IADXRibbonComponent.Root 
    {
      get {return this.GetRoot();}
    }

    string IADXRibbonComponent.XmlType 
    {
      get {return this.GetXmlType();}
    }

    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonControlCollection Collection 
    {
      get {return this.collection;}
    }

    [Browsable(false)]
    internal ObroVik.MSO.IADXRibbonComponent AsRibbon 
    {
      // Lets this class and subclasses reach the explicitly implemented interface members, which
      // cannot be called on this directly.
      get {return this as ObroVik.MSO.IADXRibbonComponent;}
    }

    System.Collections.SortedList IADXRibbonComponent.Attributes 
    {
      get {return this.GetAttributes();}
    }

    ObroVik.MSO.OBDELIXRibbonControlCollection IADXRibbonComponent.Controls 
    {
      get {return this.GetControls();}
    }

    ObroVik.MSO.OBDELIXRibbonControlCollection IADXRibbonComponent.Items 
    {
      get {return this.GetItems();}
    }

    /// <summary>
    /// Forwards to the overridable hook; the base hook does nothing, so a control only reacts to
    /// actions if it overrides DoInternalAction.
    /// </summary>
    void IADXRibbonComponent.DoAction(ObroVik.MSO.OBDELIXRibbonOnActionEventArgs e)
    {
      this.DoInternalAction(e);
    }

    protected virtual void DoInternalAction(ObroVik.MSO.OBDELIXRibbonOnActionEventArgs e)
    {
    }

    void IADXRibbonComponent.DoCreateMenu(ObroVik.MSO.OBDELIXRibbonOnCreateMenuEventArgs e)
    {
      this.DoInternalCreateMenu(e);
    }

    protected virtual void DoInternalCreateMenu(ObroVik.MSO.OBDELIXRibbonOnCreateMenuEventArgs e)
    {
    }

    /// <summary>
    /// Values below -1 are ignored with no change. Any accepted value, including -1, clears
    /// ImageMso and invalidates; the index is not checked against the image list here.
    /// </summary>
    int IADXRibbonComponent.Image 
    {
      get {return this.image;}
      set 
      {
        if (value >= -1)
        {
          this.image = value;
          this.imageMso = string.Empty;
          this.Invalidate();
        }
      }
    }

    Color IADXRibbonComponent.ImageTransparentColor 
    {
      get {return this.imageTransparentColor;}
      set 
      {
        this.imageTransparentColor = value;
        this.Invalidate();
      }
    }
    
    /// <summary>
    /// Removing the list resets Image to -1 through the interface setter, which also clears
    /// ImageMso and invalidates, so Invalidate runs twice in that case.
    /// </summary>
    System.Windows.Forms.ImageList IADXRibbonComponent.ImageList 
    {
      get {return this.imageList;}
      set 
      {
        this.imageList = value;
        if (this.imageList == null)
          this.AsRibbon.Image = -1;
        this.Invalidate();
      }
    }

    /// <summary>
    /// The value is stored without CheckValue, so it is neither trimmed nor turned from null into
    /// empty. Since null also differs from string.Empty, assigning null clears Image as well.
    /// </summary>
    String IADXRibbonComponent.ImageMso 
    {
      get {return this.imageMso;}
      set 
      {
        this.imageMso = value;
        if (this.imageMso != string.Empty)
          this.image = -1;
        this.Invalidate();
      }
    }

    String IADXRibbonComponent.Description 
    {
      get {return this.description;}
      set 
      {
        this.description = this.CheckValue(value);
        this.Invalidate();
      }
    }

    ObroVik.MSO.OBDELIXRibbonXControlSize IADXRibbonComponent.Size 
    {
      get {return this.size;}
      set 
      {
        this.size = value;
        this.Invalidate();
      }
    }

    bool IADXRibbonComponent.Pressed 
    {
      get {return this.pressed;}
      set 
      {
        this.pressed = value;
        this.Invalidate();
      }
    }

    String IADXRibbonComponent.Text 
    {
      get {return this.textValue;}
      set 
      {
        this.textValue = this.CheckValue(value);
        this.Invalidate();
      }
    }

    /// <summary>
    /// The getter goes through the virtual GetTitle so a subclass can derive the title, while the
    /// setter always stores the trimmed raw field.
    /// </summary>
    String IADXRibbonComponent.Title 
    {
      get {return this.GetTitle();}
      set 
      {
        this.title = this.CheckValue(value);
        this.Invalidate();
      }
    }

    protected virtual string GetTitle()
    {
      return this.title;
    }

    ObroVik.MSO.OBDELIXAddinModule IADXRibbonComponent.OBDELIXModule
    {
      get {return this.obdelixModule;}
      set {this.obdelixModule = value;}
    }
    
    /// <summary>
    /// Assigning the current index returns early, without clearing SelectedItemId or invalidating.
    /// </summary>
    int IADXRibbonComponent.SelectedItemIndex 
    {
      get {return this.selectedIndex;}
      set 
      {
        if (value != this.selectedIndex)
        {
          this.selectedIndex = value;
          this.selectedId = string.Empty;
          this.Invalidate();
        }
      }
    }
    
    /// <summary>
    /// The comparison uses the untrimmed input. So " a " differs from a stored "a", is stored again
    /// as "a", resets the index to -1 and invalidates.
    /// </summary>
    String IADXRibbonComponent.SelectedItemId 
    {
      get {return this.selectedId;}
      set 
      {
        if (value != this.selectedId)
        {
          this.selectedId = this.CheckValue(value);
          this.selectedIndex = -1;
          this.Invalidate();
        }
      }
    }

    int IADXRibbonComponent.ItemHeight 
    {
      get {return this.itemHeight;}
      set 
      {
        this.itemHeight = value;
        this.Invalidate();
      }
    }
    
    int IADXRibbonComponent.ItemWidth 
    {
      get {return this.itemWidth;}
      set 
      {
        this.itemWidth = value;
        this.Invalidate();
      }
    }
    
    /// <summary>
    /// Unlike most setters, Context does not call Invalidate.
    /// </summary>
    String IADXRibbonComponent.Context 
    {
      get {return this.context;}
      set {this.context = this.CheckValue(value);
      }
    }

    /// <summary>
    /// Subclasses that emit a wrapper around their element override these two; by default the type
    /// is empty and the attributes are null.
    /// </summary>
    String IADXRibbonComponent.WrappedXmlType 
    {
      get {return this.GetWrappedXmlType();}
    }
    protected virtual string GetWrappedXmlType()
    {
      return string.Empty;
    }

    System.Collections.SortedList IADXRibbonComponent.WrappedAttributes 
    {
      get {return this.GetWrappedAttributes();}
    }
    protected virtual System.Collections.SortedList GetWrappedAttributes()
    {
      return null;
    }

    bool IADXRibbonComponent.IsValid
    {
      get 
      {
        return this.Validate();
      }
    }
    
    protected virtual bool Validate()
    {
      return true;
    }

    int IADXRibbonComponent.ControlsRestricted 
    {
      get {return this.GetControlsRestricted();}
    }
    /// <summary>
    /// By default a control reports 0; a tab reports the same limit it gives its control
    /// collection.
    /// </summary>
    protected virtual int GetControlsRestricted()
    {
      return 0;
    }

    /// <summary>
    /// Records the owning collection; Dispose uses it to remove the control, and Invalidate uses it
    /// to reach a drop-down owner.
    /// </summary>
    void IADXRibbonComponent.SetCollection(OBDELIXRibbonControlCollection collection)
    {
      this.collection = collection;
    }

    /// <summary>
    /// Does nothing until a module with a RibbonUI is attached, so setters used at design time only
    /// change fields. A control with an IdMso refreshes the whole ribbon. A control with only a
    /// custom id refreshes itself and, if its owner is a drop-down, that owner too. That branch
    /// reads collection.Owner, so it expects SetCollection to have been called, and with neither id
    /// set nothing is refreshed.
    /// </summary>
    public void Invalidate()
    {
      if (this.obdelixModule != null && this.obdelixModule.RibbonUI != null)
      {
        if (this.idMso != string.Empty)
          this.obdelixModule.RibbonUI.Invalidate();
        else
          if (this.id != string.Empty)
          {
            this.obdelixModule.RibbonUI.InvalidateControl(this.id);
            if (this.collection.Owner is ObroVik.MSO.OBDELIXRibbonDropDown)
              this.collection.Owner.Invalidate();
          }
      }
    }
    /// <summary>
    /// Null and empty both become string.Empty, and other values are trimmed, so "  Save " becomes
    /// "Save".
    /// </summary>
    private string CheckValue(string value_)
    {
      if (value_ != string.Empty && value_ != null)
        return value_.Trim();
      else
        return string.Empty;
    }

    /// <summary>
    /// Each As property returns this typed as that subclass, or null when the control is of another
    /// type.
    /// </summary>
    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonTab AsRibbonTab
    {
      get {return this as ObroVik.MSO.OBDELIXRibbonTab;}
    }

    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonGroup AsRibbonGroup
    {
      get {return this as ObroVik.MSO.OBDELIXRibbonGroup;}
    }

    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonButton AsRibbonButton
    {
      get {return this as ObroVik.MSO.OBDELIXRibbonButton;}
    }

    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonCheckBox AsRibbonCheckBox
    {
      get {return this as ObroVik.MSO.OBDELIXRibbonCheckBox;}
    }

    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonLabel AsRibbonLabel
    {
      get {return this as ObroVik.MSO.OBDELIXRibbonLabel;}
    }

    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonSeparator AsRibbonSeparator
    {
      get {return this as ObroVik.MSO.OBDELIXRibbonSeparator;}
    }

    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonEditBox AsRibbonEditBox
    {
      get {return this as ObroVik.MSO.OBDELIXRibbonEditBox;}
    }

    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonItem AsRibbonItem
    {
      get {return this as ObroVik.MSO.OBDELIXRibbonItem;}
    }

    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonComboBox AsRibbonComboBox
    {
      get {return this as ObroVik.MSO.OBDELIXRibbonComboBox;}
    }

    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonDropDown AsRibbonDropDown
    {
      get {return this as ObroVik.MSO.OBDELIXRibbonDropDown;}
    }

    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonGallery AsRibbonGallery
    {
      get {return this as ObroVik.MSO.OBDELIXRibbonGallery;}
    }

    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonDialogBoxLauncher AsRibbonDialogBoxLauncher
    {
      get {return this as ObroVik.MSO.OBDELIXRibbonDialogBoxLauncher;}
    }

    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonMenu AsRibbonMenu
    {
      get {return this as ObroVik.MSO.OBDELIXRibbonMenu;}
    }

    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonMenuSeparator AsRibbonMenuSeparator
    {
      get {return this as ObroVik.MSO.OBDELIXRibbonMenuSeparator;}
    }

    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonSplitButton AsRibbonSplitButton
    {
      get {return this as ObroVik.MSO.OBDELIXRibbonSplitButton;}
    }

    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonButtonGroup AsRibbonButtonGroup
    {
      get {return this as ObroVik.MSO.OBDELIXRibbonButtonGroup;}
    }

    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonBox AsRibbonBox
    {
       get {return this as ObroVik.MSO.OBDELIXRibbonBox;} 
    }
    [Browsable(false)]
    public ObroVik.MSO.OBDELIXRibbonCommand AsRibbonCommand
    {
       get {return this as ObroVik.MSO.OBDELIXRibbonCommand;} 
    }
    /// <summary>
    /// The default null means no child type is accepted by IsControlAllowed.
    /// </summary>
    protected virtual System.Type[] GetAllowedTypes()
    { 
      return null;
    }

    internal System.Type[] AllowedTypes
    {
      get {return this.GetAllowedTypes();}
    }

    internal bool IsDesignMode
    {
      get {return this.DesignMode;}
    }

    /// <summary>
    /// A child is accepted only if this control has a Controls or Items collection and the child's
    /// exact runtime type is listed. Array.IndexOf compares types by equality, so subclasses of a
    /// listed type are rejected. For example, a tab lists only the group type, so a button passed
    /// to a tab returns false.
    /// </summary>
    bool IADXRibbonComponent.IsControlAllowed(ObroVik.MSO.IADXRibbonComponent control)
    { 
      if (this.AsRibbon.Controls != null || this.AsRibbon.Items != null)
      {
        System.Type[] types = this.GetAllowedTypes();
        if (types != null)
        {
          return System.Array.IndexOf(types, control.GetType()) > -1;
        }
        else
          return false;
      }
      else
        return false; 
    }
		#endregion
	}
}
