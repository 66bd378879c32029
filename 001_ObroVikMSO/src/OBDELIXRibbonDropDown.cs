/*
 * Extends the custom drop-down with a SizeString setting and a separate collection of controls.
 * That collection is limited to the collectionRestricted value, and GetAllowedTypes allows only
 * items and buttons in it. The base items collection is created first; this class then subscribes
 * to its change and end-of-update events so that any edit calls Invalidate. The XML element
 * becomes "control" when IdMso is set, and sizeString is added to the base attributes only for a
 * custom control that has an Id.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;

namespace ObroVik.MSO
{
	[ToolboxItem(false)]
	[System.Runtime.InteropServices.ComVisible(false)]
	[DesignTimeVisible(false)]
	public class OBDELIXRibbonDropDown : OBDELIXRibbonCustomDropDown
	{
		#region Development time only properties and methods
		[Description("A string, such as 'wwwwwwwwww', that determines the size of the control."), Browsable(true), DefaultValue("")]
		public string SizeString
		{
            get { return this.sizeString; }
			set { this.sizeString = value; }
		}

        [Description("Controls of the ribbon drop down."), Browsable(false)]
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
        /// This value is passed to the controls collection and is also returned by
        /// GetControlsRestricted.
        /// </summary>
        private int collectionRestricted = 16;
		private IContainer components = null;
        private string sizeString = string.Empty;
        private OBDELIXRibbonControlCollection controls = null;
        /// <summary>
        /// Returned by GetAllowedTypes as the only types the controls collection accepts.
        /// </summary>
        private Type[] allowedTypes = new Type[] { typeof(OBDELIXRibbonItem), typeof(OBDELIXRibbonButton) };

		public OBDELIXRibbonDropDown(System.ComponentModel.IContainer container)
		{
			container.Add(this);
			InitializeComponent();
		}

		public OBDELIXRibbonDropDown()
		{
			InitializeComponent();
		}

		protected override void Dispose(bool disposing)
		{
			if(disposing && !disposed)
			{
				disposed = true;
				// Disposes the controls collection only once. The base Dispose then disposes
				// items.
				this.controls.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// The base constructor has already run its own InitializeComponent, so items is non-null
		/// when the handlers are attached here.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.controls = new OBDELIXRibbonControlCollection(this, this.collectionRestricted);
            this.items.OnCollectionChanged += new OBDELIXRibbonControlCollection.OBDELIXOnCollectionChanged_EventHandler(this.CollectionChanged);
            this.items.OnEndUpdate += new EventHandler(this.Updated);
		}

		protected override string GetXmlType()
		{
			// A control with IdMso set is written as a generic "control" element rather than
			// "dropDown".
			if (this.IdMso != string.Empty) return "control"; //Do not localize
			return "dropDown"; //Do not localize
		}

		protected override System.Collections.SortedList GetAttributes()
		{
			System.Collections.SortedList attrs = base.GetAttributes ();
            IADXRibbonComponent comp = this.AsRibbon;
            // Written only when Id is set and IdMso is empty, so built-in drop-downs never receive
            // sizeString.
            if (this.Id != string.Empty && this.IdMso == string.Empty && this.sizeString != string.Empty)
                    attrs["sizeString"] = this.sizeString; //Do not localize
            return attrs;
		}

		protected override OBDELIXRibbonControlCollection GetControls()
		{
			return this.controls;
		}

        protected override int GetControlsRestricted()
        {
            return this.collectionRestricted;
        }

        protected override Type[] GetAllowedTypes()
        {
            return this.allowedTypes;
        }

        /// <summary>
        /// Both item-collection events lead to Invalidate, whether a single element changed or a
        /// batch update ended.
        /// </summary>
        private void CollectionChanged(int index, object value, OBDELIXRibbonControlCollection.Action action)
        {
            this.Invalidate();
        }

        private void Updated(object sender, EventArgs e)
        {
            this.Invalidate();
        }
		#endregion
	}
}
