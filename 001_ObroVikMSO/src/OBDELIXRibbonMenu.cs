/*
 * Describes a Ribbon menu for Office custom UI: it keeps child controls in a collection, reports
 * its element name and attributes for markup generation, and can produce the menu's child markup
 * on demand. Most properties store their values through AsRibbon, while Controls, ItemSize and
 * Dynamic live in this class and steer GetXmlType and GetAttributes. When a create-menu request
 * arrives, DoInternalCreateMenu first raises OnCreate so handlers can fill Controls. For dynamic
 * requests it then serializes those children into a menu element and returns the text in the event
 * arguments. Placement, image and callback attributes depend on the owning control and on the root
 * returned by GetRoot.
 */
using System;
using System.Drawing;
using System.Xml;
using System.Text;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	#region OBDELIXRibbonMenu

	[ComVisible(false)]
	[ToolboxItem(false)]
	[DesignTimeVisible(false)]
	public class OBDELIXRibbonMenu : OBDELIXRibbonCustomControl
	{
		#region OnCreate event

		/// <summary>
		/// Backing delegate for OnCreate; the Synchronized accessors below lock the instance, so
		/// concurrent subscribe and unsubscribe calls cannot interleave on this field.
		/// </summary>
		private OBDELIXRibbonCreateMenu_EventHandler OnCreateEvent;

		[
		DescriptionAttribute("If the Dynamic property is False, occurs when the control is created. If the Dynamic property is True, occurs also when the menu is about to drop down.")
		]
		public event OBDELIXRibbonCreateMenu_EventHandler OnCreate
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				OnCreateEvent += value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				OnCreateEvent -= value;
			}
		}

		#endregion

		#region Members

		/// <summary>
		/// Registers with the designer container before building the child collection, so a null
		/// container throws before any initialization happens.
		/// </summary>
		public OBDELIXRibbonMenu(System.ComponentModel.IContainer container)
		{
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
			container.Add(this);
			this.InitializeComponent();
		}

		public OBDELIXRibbonMenu()
		{
			//This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		/// <summary>
		/// The disposed flag stops a second Dispose(true) from disposing the child collection
		/// again; the base Dispose is still called on every call.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if (disposing && !this.disposed)
			{
				this.disposed = true;
				this.controls.Dispose();
			}

			base.Dispose (disposing);
		}

		#endregion

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.controls = new OBDELIXRibbonControlCollection(this, this.collectionRestricted);
		}
		#endregion

		#region Members and hidden properties

		private bool disposed = false;
		/// <summary>
		/// Handed to the child collection when InitializeComponent builds it, and returned
		/// unchanged by GetControlsRestricted.
		/// </summary>
		private int collectionRestricted = 1000;
		private System.ComponentModel.Container components = null;
		private OBDELIXRibbonControlCollection controls = null;
		/// <summary>
		/// ItemSize and Dynamic are stored here rather than through AsRibbon; ItemSize is read only
		/// by GetAttributes, and Dynamic by GetXmlType and GetAttributes.
		/// </summary>
		private OBDELIXRibbonXItemSize itemSize = OBDELIXRibbonXItemSize.Normal;
		private bool dynamic = false;
		/// <summary>
		/// Set while OnCreate handlers run, so a create request arriving during a handler does not
		/// raise the event a second time.
		/// </summary>
		private bool inUse = false;

		#endregion

		#region Properties

		/// <summary>
		/// Reads and writes through AsRibbon, as do the other properties here except Controls,
		/// ItemSize and Dynamic.
		/// </summary>
		[
		BrowsableAttribute(true),
		EditorAttribute(typeof(ObroVik.MSO.OBDELIXRibbonsEditor), typeof(System.Drawing.Design.UITypeEditor)),
		DescriptionAttribute("Ribbon types for which the Ribbon control will be shown."),
		DefaultValue(OBDELIXRibbons.msrOutlookMailRead | OBDELIXRibbons.msrOutlookMailCompose | OBDELIXRibbons.msrExcelWorkbook | OBDELIXRibbons.msrWordDocument | OBDELIXRibbons.msrAccessDatabase | OBDELIXRibbons.msrPowerPointPresentation),
		TypeConverter(typeof(ObroVik.MSO.OBDELIXRibbonsConvertor))
		]
		public OBDELIXRibbons Ribbons
		{
			get
			{
				return this.AsRibbon.Ribbons;
			}
			set
			{
				this.AsRibbon.Ribbons = value;
			}
		}

		[
		BrowsableAttribute(true),
		DescriptionAttribute("A string value representing the control's Id."),
		DefaultValue("")
		]
		public string Id
		{
			get
			{
				return this.AsRibbon.Id;
			}
			set
			{
				this.AsRibbon.Id = value;
			}
		}

		[
		BrowsableAttribute(true),
		DescriptionAttribute("A string value representing the Id of a built-in Ribbon control."),
		DefaultValue("")
		]
		public string IdMso
		{
			get
			{
				return this.AsRibbon.IdMso;
			}
			set
			{
				this.AsRibbon.IdMso = value;
			}
		}

		/// <summary>
		/// The default of -1 means no image; GetAttributes emits getImage, and showImage true, only
		/// for values of 0 or more.
		/// </summary>
		[
		BrowsableAttribute(true),
		DescriptionAttribute("Specifies the index of an image in an Imagelist that supplies images for the control."),
		DefaultValue((int) -1),
		RefreshProperties(RefreshProperties.All),
		Editor(typeof(ObroVik.MSO.OBDELIXImageIndexEditor), typeof(System.Drawing.Design.UITypeEditor)),
		TypeConverter(typeof(ObroVik.MSO.AdvancedImageIndexConverter))
		]
		public int Image
		{
			get
			{
				return this.AsRibbon.Image;
			}
			set
			{
				this.AsRibbon.Image = value;
			}
		}

		[
		BrowsableAttribute(true),
		DescriptionAttribute("Returns or sets the button image color to be transparent when the bitmap is drawn.")
		]
		public Color ImageTransparentColor
		{
			get
			{
				return this.AsRibbon.ImageTransparentColor;
			}
			set
			{
				this.AsRibbon.ImageTransparentColor = value;
			}
		}

		[
		BrowsableAttribute(true),
		DescriptionAttribute("The ImageList component providing images for the control."),
		DefaultValue(null),
		RefreshProperties(RefreshProperties.All)
		]
		public System.Windows.Forms.ImageList ImageList
		{
			get
			{
				return this.AsRibbon.ImageList;
			}
			set
			{
				this.AsRibbon.ImageList = value;
			}
		}

		[
		BrowsableAttribute(true),
		DescriptionAttribute("The Id of a built-in image."),
		DefaultValue(""),
		RefreshProperties(RefreshProperties.All)
		]
		public string ImageMso
		{
			get
			{
				return this.AsRibbon.ImageMso;
			}
			set
			{
				this.AsRibbon.ImageMso = value;
			}
		}

		/// <summary>
		/// The setter swaps the collection reference; Dispose, GetControls and dynamic content
		/// generation all use whichever collection is current at the time they run.
		/// </summary>
		[
		BrowsableAttribute(false),
		DescriptionAttribute("Controls of the ribbon menu."),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Content)
		]
		public OBDELIXRibbonControlCollection Controls
		{
			get
			{
				return this.controls;
			}
			set
			{
				this.controls = value;
			}
		}

		/// <summary>
		/// Only one placement attribute is ever emitted: GetAttributes checks InsertAfterIdMso,
		/// InsertAfterId, InsertBeforeIdMso and InsertBeforeId in that order and uses the first
		/// non-empty one.
		/// </summary>
		[
		BrowsableAttribute(true),
		DescriptionAttribute("The control will be inserted after a built-in Ribbon control identified by the IdMso specified in this property."),
		DefaultValue(""),
		RefreshProperties(RefreshProperties.All),
		]
		public string InsertAfterIdMso
		{
			get
			{
				return this.AsRibbon.InsertAfterIdMso;
			}
			set
			{
				this.AsRibbon.InsertAfterIdMso = value;
			}
		}
		
		[
		BrowsableAttribute(true),
		DescriptionAttribute("The control will be inserted after a custom Ribbon control identified by the Id specified in this property."),
		DefaultValue(""),
		RefreshProperties(RefreshProperties.All),
		]
		public string InsertAfterId
		{
			get
			{
				return this.AsRibbon.InsertAfterId;
			}
			set
			{
				this.AsRibbon.InsertAfterId = value;
			}
		}
		
		[
		BrowsableAttribute(true),
		DescriptionAttribute("The control will be inserted before a built-in Ribbon control identified by the IdMso specified in this property."),
		DefaultValue(""),
		RefreshProperties(RefreshProperties.All),
		]
		public string InsertBeforeIdMso
		{
			get
			{
				return this.AsRibbon.InsertBeforeIdMso;
			}
			set
			{
				this.AsRibbon.InsertBeforeIdMso = value;
			}
		}
		
		[
		BrowsableAttribute(true),
		DescriptionAttribute("The control will be inserted before a custom Ribbon control identified by the Id specified in this property."),
		DefaultValue(""),
		RefreshProperties(RefreshProperties.All),
		]
		public string InsertBeforeId
		{
			get
			{
				return this.AsRibbon.InsertBeforeId;
			}
			set
			{
				this.AsRibbon.InsertBeforeId = value;
			}
		}

		[
		BrowsableAttribute(true),
		DescriptionAttribute("The caption string of the control."),
		DefaultValue("")
		]
		public string Caption
		{
			get
			{
				return this.AsRibbon.Caption;
			}
			set
			{
				this.AsRibbon.Caption = value;
			}
		}

		[
		BrowsableAttribute(true),
		DescriptionAttribute("True if the caption is visible."),
		DefaultValue(true)
		]
		public bool ShowCaption
		{
			get
			{
				return this.AsRibbon.ShowCaption;
			}
			set
			{
				this.AsRibbon.ShowCaption = value;
			}
		}
		
		[
		BrowsableAttribute(true),
		DescriptionAttribute("The description of the control."),
		DefaultValue("")
		]
		public string Description
		{
			get
			{
				return this.AsRibbon.Description;
			}
			set
			{
				this.AsRibbon.Description = value;
			}
		}

		[
		BrowsableAttribute(true),
		DescriptionAttribute("Returns or sets the size of the control."),
		DefaultValue(OBDELIXRibbonXControlSize.Regular),
		]
		public OBDELIXRibbonXControlSize Size
		{
			get
			{
				return this.AsRibbon.Size;
			}
			set
			{
				this.AsRibbon.Size = value;
			}
		}

		/// <summary>
		/// Written as itemSize only for a non-dynamic menu without an IdMso; built-in and dynamic
		/// menus leave it out.
		/// </summary>
		[
		BrowsableAttribute(true),
		DescriptionAttribute("The size of an item of a Ribbon control."),
		DefaultValue(OBDELIXRibbonXItemSize.Normal),
		]
		public OBDELIXRibbonXItemSize ItemSize
		{
			get
			{
				return this.itemSize;
			}
			set
			{
				this.itemSize = value;
			}
		}

		[
		BrowsableAttribute(true),
		DescriptionAttribute("The title of the menu."),
		DefaultValue("")
		]
		public string Title
		{
			get
			{
				return this.AsRibbon.Title;
			}
			set
			{
				this.AsRibbon.Title = value;
			}
		}

		[
		BrowsableAttribute(true),
		DescriptionAttribute("True if the control is enabled."),
		DefaultValue(true)
		]
		public bool Enabled
		{
			get
			{
				return this.AsRibbon.Enabled;
			}
			set
			{
				this.AsRibbon.Enabled = value;
			}
		}

		[
		BrowsableAttribute(true),
		DescriptionAttribute("True if the control is visible."),
		DefaultValue(true)
		]
		public bool Visible
		{
			get
			{
				return this.AsRibbon.Visible;
			}
			set
			{
				this.AsRibbon.Visible = value;
			}
		}

		[
		BrowsableAttribute(true),
		Description("The text string shown when the user moves the mouse pointer over the control."),
		DefaultValue("")
		]
		public string SuperTip
		{
			get
			{
				return this.AsRibbon.SuperTip;
			}
			set
			{
				this.AsRibbon.SuperTip = value;
			}
		}

		[
		BrowsableAttribute(true),
		DescriptionAttribute("The text string shown when the user moves the mouse pointer over the control."),
		DefaultValue("")
		]
		public string ScreenTip
		{
			get
			{
				return this.AsRibbon.ScreenTip;
			}
			set
			{
				this.AsRibbon.ScreenTip = value;
			}
		}

		[
		BrowsableAttribute(true),
		DescriptionAttribute("Returns or sets a string value indicating the key or key combination to be pressed on the keyboard in order to access the control."),
		DefaultValue("")
		]
		public string KeyTip
		{
			get
			{
				return this.AsRibbon.KeyTip;
			}
			set
			{
				this.AsRibbon.KeyTip = value;
			}
		}

		/// <summary>
		/// Switches GetXmlType to dynamicMenu and makes GetAttributes request content through
		/// getContent_Callback, invalidated on each drop, in place of itemSize.
		/// </summary>
		[
		BrowsableAttribute(true),
		DescriptionAttribute("True if the control is Dynamic Menu."),
		DefaultValue(false)
		]
		public bool Dynamic
		{
			get
			{
				return this.dynamic;
			}
			set
			{
				this.dynamic = value;
			}
		}

		#endregion

		#region OBDELIXRibbonCustomControl Members

		protected override OBDELIXRibbonControlCollection GetControls()
		{
			return this.controls;
		}

		/// <summary>
		/// A menu exposes children only through Controls; it has no item collection.
		/// </summary>
		protected override OBDELIXRibbonControlCollection GetItems()
		{
			return null;
		}

		/// <summary>
		/// Example: IdMso set and the owner has no IdMso gives control; IdMso set under an owner
		/// that also has an IdMso falls through to dynamicMenu or menu, depending on Dynamic.
		/// </summary>
		protected override string GetXmlType()
		{
			if(this.IdMso != String.Empty && this.AsRibbon.Collection.Owner.AsRibbon.IdMso == String.Empty)
				return "control";
			else if(this.dynamic)
				return "dynamicMenu";
			else
				return "menu";
		}

		/// <summary>
		/// Builds the attribute map for this element; SortedList keeps its keys sorted, so
		/// iteration follows attribute name rather than the order of assignment below.
		/// </summary>
		protected override SortedList GetAttributes()
		{
			SortedList attributes = new SortedList();
			IADXRibbonComponent m = this.AsRibbon;

			// A built-in menu (IdMso set) gets fixed values for label, tips and enabled state
			// instead of callbacks.
			if(this.IdMso != String.Empty)
			{
				attributes["idMso"] = m.IdMso;

				// Under an owner that has its own IdMso, only idMso is emitted; the placement,
				// imageMso, getSize and getVisible steps below are skipped by this early return.
				if(this.AsRibbon.Collection.Owner.AsRibbon.IdMso != String.Empty)
					return attributes;

				// Here only ImageMso decides showImage; the Image index is ignored for built-in
				// menus.
				if(m.ImageMso != String.Empty)
					attributes["showImage"] = "true";
				else
					attributes["showImage"] = "false";

				attributes["showLabel"] = (m.ShowCaption ? "true" : "false");

				attributes["enabled"] = (m.Enabled ? "true" : "false");

				// The description is left out whenever the root is an OBDELIXRibbonOfficeMenu.
				if(!(this.GetRoot() is OBDELIXRibbonOfficeMenu))
					if(m.Description != String.Empty)
						attributes["description"] = m.Description;
			
				if(m.KeyTip != String.Empty)
					attributes["keytip"] = m.KeyTip;
				
				if(m.Caption != String.Empty)
					attributes["label"] = m.Caption;

				if(m.SuperTip != String.Empty)
					attributes["supertip"] = m.SuperTip;

				if(m.ScreenTip != String.Empty)
					attributes["screentip"] = m.ScreenTip;
			}
			else
			{
				// The default: prefix matches the xmlns:default declaration that
				// DoInternalCreateMenu writes into dynamic content when the module has a
				// Namespace.
				if(m.OBDELIXModule.Namespace != String.Empty )
					attributes["idQ"] = "default:" + m.Id;
				else
					attributes["id"] = m.Id;

				// A dynamic menu gets getContent and no itemSize; an ItemSize other than Normal or
				// Large also emits no itemSize.
				if(this.dynamic)
				{
					attributes["invalidateContentOnDrop"] = "true";
					attributes["getContent"] = "getContent_Callback";
				}
				else if(this.itemSize == OBDELIXRibbonXItemSize.Normal)
					attributes["itemSize"] = "normal";
				else if(this.itemSize == OBDELIXRibbonXItemSize.Large)
					attributes["itemSize"] = "large";

				if(m.Image >= 0)
					attributes["getImage"] = "getImage_Callback";

				// Example: Image = -1 with an empty ImageMso gives showImage false; Image = 2
				// gives showImage true plus getImage.
				if(m.ImageMso != String.Empty || m.Image >= 0)
					attributes["showImage"] = "true";
				else
					attributes["showImage"] = "false";

				attributes["getShowLabel"] = "getShowLabel_Callback";

				attributes["getEnabled"] = "getEnabled_Callback";

				if(!(this.GetRoot() is OBDELIXRibbonOfficeMenu))
					attributes["getDescription"] = "getDescription_Callback";

				attributes["getKeytip"] = "getKeytip_Callback";

				attributes["getLabel"] = "getLabel_Callback";
				
				// Inside a split button the supertip is written as a fixed value, and only when
				// non-empty; elsewhere it comes from the callback.
				if(m.Collection.Owner is OBDELIXRibbonSplitButton)
				{
					if(m.SuperTip != String.Empty)
						attributes["supertip"] = m.SuperTip;
				}
				else
					attributes["getSupertip"] = "getSuperTip_Callback";

				attributes["getScreentip"] = "getScreenTip_Callback";
				
				// getTitle is requested only inside an Office menu tree, and only when Title is
				// set.
				if(this.GetRoot() is OBDELIXRibbonOfficeMenu && m.Title != String.Empty)
					attributes["getTitle"] = "getTitle_Callback";
			}

			// Example: if both InsertAfterId and InsertBeforeIdMso are set, only insertAfterQ is
			// written.
			if (m.InsertAfterIdMso != String.Empty)
				attributes["insertAfterMso"] = m.InsertAfterIdMso;
			else if (m.InsertAfterId != String.Empty)
				attributes["insertAfterQ"] = m.InsertAfterId;
			else if (m.InsertBeforeIdMso != String.Empty)
				attributes["insertBeforeMso"] = m.InsertBeforeIdMso;
			else if (m.InsertBeforeId != String.Empty)
				attributes["insertBeforeQ"] = m.InsertBeforeId;

			if(m.ImageMso != String.Empty)
				attributes["imageMso"] = m.ImageMso;

			// getSize is requested only when the owner is not a menu, split button or button group
			// and the root is not an Office menu.
			if (!(m.Collection.Owner is OBDELIXRibbonMenu) &&
				!(m.Collection.Owner is OBDELIXRibbonSplitButton) &&
				!(m.Collection.Owner is OBDELIXRibbonButtonGroup) &&
				!(this.GetRoot() is OBDELIXRibbonOfficeMenu))
				
				attributes["getSize"] = "getSize_Callback";

			attributes["getVisible"] = "getVisible_Callback";

			return attributes;
		}

		/// <summary>
		/// Raises OnCreate first so handlers can populate Controls; then, if the request is
		/// dynamic, serializes the current children as the menu's content.
		/// </summary>
		protected override void DoInternalCreateMenu(OBDELIXRibbonOnCreateMenuEventArgs e)
		{
			// The event is raised only when handlers exist and no earlier raise is still running;
			// re-entry skips the handlers but still builds dynamic content below.
			if(this.OnCreateEvent != null && !this.inUse)
			{
				this.inUse = true;
				try
				{
					// Handlers receive the live Controls collection, so changes they make appear
					// in the content built below.
					OBDELIXRibbonCreateMenuEventArgs createMenuEventArgs = new OBDELIXRibbonCreateMenuEventArgs(this.Controls);

					this.OnCreateEvent(this, createMenuEventArgs);
				}
				catch(Exception ex)
				{
					// Handler exceptions are wrapped and passed to the module's DoError instead of
					// propagating, so content generation still runs.
					this.AsRibbon.OBDELIXModule.DoError(this, OBDELIXExternalException.Wrap(ex));
				}
				finally
				{
					this.inUse = false;
				}
			}

			// The choice depends on the request's Dynamic flag, not on this menu's Dynamic
			// property.
			if(e.Dynamic)
			{
				XmlTextWriter writer = null;

				try
				{
					IADXRibbonComponent m = this.AsRibbon;
					IADXRibbonComponent m1;

					// ASCII is used for both writing and decoding the buffer, so the two encodings
					// must be kept the same.
					writer = new XmlTextWriter(new System.IO.MemoryStream(), Encoding.ASCII);
					writer.Formatting = Formatting.Indented;
					writer.WriteStartElement("menu");
					writer.WriteAttributeString("xmlns", "http://schemas.microsoft.com/office/2006/01/customui");
					// The prefix is declared only when the module has a Namespace, matching the
					// idQ values that GetAttributes produces in that case.
					if(m.OBDELIXModule.Namespace != String.Empty)
						writer.WriteAttributeString("xmlns:default", m.OBDELIXModule.GetProgID());

					for (int i=0; i < this.Controls.Count; i++)
					{
						m1 = this.Controls[i];
					
						// Each child is written by the module with the All filter, in the order of
						// Controls.
						m.OBDELIXModule.ProcessChildren(writer, m1, "All");
					}

					writer.WriteEndElement();
					writer.Flush();
					((System.IO.MemoryStream)writer.BaseStream).Close();

					// ToArray still works after the MemoryStream is closed and returns only the
					// written data.
					e.XmlContent = Encoding.ASCII.GetString(((System.IO.MemoryStream)writer.BaseStream).ToArray());
				}
				finally
				{
					// The writer is closed even if serialization throws; the exception still
					// propagates and XmlContent is not assigned.
					if(writer != null)
						writer.Close();
				}
			}
		}

		/// <summary>
		/// Resolves the root through the owning collection's control, so this menu must belong to a
		/// collection before markup is built.
		/// </summary>
		protected override OBDELIXRibbonCustomControl GetRoot()
		{
			return this.AsRibbon.Collection.Owner.AsRibbon.Root;
		}

		#endregion

		#region OBDELIXRibbonCollectionOwner Members

		/// <summary>
		/// Returns the same value that InitializeComponent handed to the child collection.
		/// </summary>
		protected override int GetControlsRestricted()
		{
			return this.collectionRestricted;
		}

		/// <summary>
		/// Only these child types may be added to a menu's collection. A nested OBDELIXRibbonMenu
		/// is allowed, so menus can contain submenus.
		/// </summary>
		Type[] allowedTypes = new Type[] {typeof(OBDELIXRibbonButton),
										  typeof(OBDELIXRibbonCheckBox),
										  typeof(OBDELIXRibbonMenu),
										  typeof(OBDELIXRibbonMenuSeparator),
										  typeof(OBDELIXRibbonGallery),
										  typeof(OBDELIXRibbonSplitButton)
										 };
		/// <summary>
		/// Returns the instance's array itself, not a copy, so changes to its elements change what
		/// this menu accepts.
		/// </summary>
		protected override Type[] GetAllowedTypes()
		{
			return this.allowedTypes;
		}

		#endregion
	}

	#endregion

}
