/*
 * Describes a separator inside a Ribbon menu: it has no children and contributes only an element
 * name and a small attribute set for markup generation. Every property stores its value through
 * AsRibbon. GetAttributes writes the id, at most one placement attribute and, when a caption is
 * set, a title served by the label callback. GetRoot resolves the root through the owning
 * collection, so the separator must belong to one before markup is produced.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	#region OBDELIXRibbonMenuSeparator

	[ComVisible(false)]
	[ToolboxItem(false)]
	[DesignTimeVisible(false)]
	public class OBDELIXRibbonMenuSeparator : OBDELIXRibbonCustomControl
	{
		#region Members

		/// <summary>
		/// Registers with the designer container first, so a null container throws before
		/// initialization.
		/// </summary>
		public OBDELIXRibbonMenuSeparator(System.ComponentModel.IContainer container)
		{
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
			container.Add(this);
			this.InitializeComponent();
		}

		public OBDELIXRibbonMenuSeparator()
		{
			//This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		/// <summary>
		/// Only records disposal; unlike the menu, there is no child collection to release.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if (disposing && !this.disposed)
			{
				this.disposed = true;
			}

			base.Dispose( disposing );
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
		}
		#endregion

		#region Members and hidden properties

		private bool disposed = false;
		private System.ComponentModel.Container components = null;
	
		#endregion

		#region Properties

		[
		BrowsableAttribute(true),
		EditorAttribute(typeof(ObroVik.MSO.OBDELIXRibbonsEditor), typeof(System.Drawing.Design.UITypeEditor)),
		DescriptionAttribute("Ribbon types for which the Ribbon control will be shown."),
		TypeConverter(typeof(ObroVik.MSO.OBDELIXRibbonsConvertor)),
		DefaultValue(OBDELIXRibbons.msrOutlookMailRead | OBDELIXRibbons.msrOutlookMailCompose | OBDELIXRibbons.msrExcelWorkbook | OBDELIXRibbons.msrWordDocument | OBDELIXRibbons.msrAccessDatabase | OBDELIXRibbons.msrPowerPointPresentation),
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

		/// <summary>
		/// GetAttributes emits at most one placement attribute, taking the first non-empty of
		/// InsertAfterIdMso, InsertAfterId, InsertBeforeIdMso and InsertBeforeId.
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

		/// <summary>
		/// The caption text itself is never written; a non-empty Caption only makes GetAttributes
		/// request getTitle through getLabel_Callback.
		/// </summary>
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
		
		#endregion

		#region OBDELIXRibbonCustomControl Members

		protected override string GetXmlType()
		{
			return "menuSeparator";
		}

		/// <summary>
		/// Example: with a module Namespace set and Id sep1, the result holds idQ = default:sep1;
		/// without a Namespace it holds id = sep1.
		/// </summary>
		protected override SortedList GetAttributes()
		{
			SortedList attributes = new SortedList();

			IADXRibbonComponent m = this.AsRibbon;

			if(m.OBDELIXModule.Namespace != String.Empty )
				attributes["idQ"] = "default:" + m.Id;
			else
				attributes["id"] = m.Id;

			// Example: if both InsertAfterIdMso and InsertBeforeId are set, only insertAfterMso is
			// written.
			if (m.InsertAfterIdMso != String.Empty)
				attributes["insertAfterMso"] = m.InsertAfterIdMso;
			else if (m.InsertAfterId != String.Empty)
				attributes["insertAfterQ"] = m.InsertAfterId;
			else if (m.InsertBeforeIdMso != String.Empty)
				attributes["insertBeforeMso"] = m.InsertBeforeIdMso;
			else if (m.InsertBeforeId != String.Empty)
				attributes["insertBeforeQ"] = m.InsertBeforeId;

			if(m.Caption != String.Empty)
				attributes["getTitle"] = "getLabel_Callback";

			return attributes;
		}

		/// <summary>
		/// Uses the owner's root, so the separator must already sit in a collection.
		/// </summary>
		protected override OBDELIXRibbonCustomControl GetRoot()
		{
			return this.AsRibbon.Collection.Owner.AsRibbon.Root;
		}

		/// <summary>
		/// Separators hold neither controls nor items, so both getters return null.
		/// </summary>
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

	#endregion
}
