/*
 * Defines a Ribbon gallery built on the custom drop-down. It adds a grid layout (rows and
 * columns), item size and control size, all emitted as XML attributes. It also adds a separate
 * controls collection, which GetAllowedTypes limits to items and buttons and whose limit
 * GetControlsRestricted reports. GetXmlType writes "control" for a built-in gallery. GetAttributes
 * starts from the base map and adds the gallery attributes only for a custom gallery with an Id.
 * The getSize callback is left out when the gallery sits in a menu or a button group, or under an
 * Office menu root.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;

namespace ObroVik.MSO
{
	[ToolboxItem(false)]
	[System.Runtime.InteropServices.ComVisible(false)]
	[DesignTimeVisible(false)]
	public class OBDELIXRibbonGallery : OBDELIXRibbonCustomDropDown
	{
		#region Development time only properties and methods

        [Description("The description of the control.")]
        [Browsable(true)]
        [DefaultValue("")]
        public string Description
        {
            get { return this.AsRibbon.Description; }
            set { this.AsRibbon.Description = value; }
        }
		/// <summary>
		/// Rows and Columns are stored locally and not on AsRibbon. They are written as plain
		/// numbers only on the custom path.
		/// </summary>
		[Description("The number of rows to display in the gallery."), Browsable(true), DefaultValue(1)]
		public int Rows
		{
            get { return this.rows; }
			set { this.rows = value; }
		}
		[Description("The number of columns to display in the gallery."), Browsable(true), DefaultValue(1)]
		public int Columns
		{
            get { return this.columns; }
            set { this.columns = value;  }
        }
		[Browsable(true), DefaultValue(OBDELIXRibbonXControlSize.Regular), Description("Returns or sets the size of the control.")]
		public OBDELIXRibbonXControlSize Size
		{
			get { return this.AsRibbon.Size; }
			set { this.AsRibbon.Size = value; }
		}
		/// <summary>
		/// ItemHeight and ItemWidth default to -1 and are delivered through the getItemHeight and
		/// getItemWidth callbacks rather than as literal attributes.
		/// </summary>
		[Browsable(true), DefaultValue(-1), Description("The height of items, in pixels.")]
		public int ItemHeight
		{
            get { return this.AsRibbon.ItemHeight; }
			set { this.AsRibbon.ItemHeight = value; }
		}
		[Browsable(true), DefaultValue(-1), Description("The width of items, in pixels.")]
		public int ItemWidth
		{
            get { return this.AsRibbon.ItemWidth; }
			set { this.AsRibbon.ItemWidth = value; }
		}

        [Description("Controls of the ribbon gallery."), Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public OBDELIXRibbonControlCollection Controls
        {
            get { return this.controls; }
            set { this.controls = value; }
        }
		#endregion

		#region Runtime again
        private bool disposed = false;
        /// <summary>
        /// This value is passed to the controls collection and also returned by
        /// GetControlsRestricted.
        /// </summary>
        private int collectionRestricted = 16;
		private IContainer components = null;
        private int rows = 1;
        private int columns= 1;
        private OBDELIXRibbonControlCollection controls = null;
        private Type[] allowedTypes = new Type[] { typeof(OBDELIXRibbonItem), typeof(OBDELIXRibbonButton) };

		public OBDELIXRibbonGallery(System.ComponentModel.IContainer container)
		{
			container.Add(this);
			InitializeComponent();
		}

		public OBDELIXRibbonGallery()
		{
			InitializeComponent();
		}

		protected override void Dispose(bool disposing)
		{
			if(disposing && !disposed)
			{
				disposed = true;
                // Disposes the gallery's own controls collection once. The base Dispose then
                // disposes items.
                this.controls.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Runs after the base class's InitializeComponent, so items already exists by this point.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
            this.controls = new OBDELIXRibbonControlCollection(this, this.collectionRestricted);
		}

		protected override string GetXmlType()
		{
			// A gallery with IdMso set is written as a generic "control" element.
			if (this.IdMso != string.Empty) return "control"; //Do not localize
			return "gallery"; //Do not localize
		}

		protected override System.Collections.SortedList GetAttributes()
		{
			System.Collections.SortedList attrs = base.GetAttributes ();
			IADXRibbonComponent comp = this.AsRibbon;
			// A custom gallery needs an Id and no IdMso. Otherwise only the base attributes are
			// returned.
			if (this.Id != string.Empty && this.IdMso == string.Empty)
			{
				attrs["rows"] = this.rows.ToString(); //Do not localize
				attrs["columns"] = this.columns.ToString(); //Do not localize
				// Always written as "true" for a custom gallery.
				attrs["invalidateContentOnDrop"] = "true"; //Do not localize
				attrs["getItemHeight"] = "getItemHeight_Callback"; //Do not localize
				attrs["getItemWidth"] = "getItemWidth_Callback"; //Do not localize
				// getSize is written only when the owner is neither a menu nor a button group and
				// the root is not an Office menu. For example, a gallery placed in a menu gets no
				// getSize attribute.
				if (!(comp.Collection.Owner is OBDELIXRibbonMenu) && !(comp.Collection.Owner is OBDELIXRibbonButtonGroup)
					&& !(this.GetRoot() is OBDELIXRibbonOfficeMenu))
					attrs["getSize"] = "getSize_Callback"; //Do not localize
			}
			return attrs;
		}

		protected override OBDELIXRibbonControlCollection GetControls()
		{
			return controls;
		}
        protected override int GetControlsRestricted()
        {
            return this.collectionRestricted;
        }

        protected override Type[] GetAllowedTypes()
        {
            return this.allowedTypes;
        }
		#endregion
	}
}
