/*
 * Represents the ribbon's file menu as a design-time component that holds a collection of child
 * controls and emits a fileMenu element. The menu owns that collection: InitializeComponent
 * creates it, and Dispose disposes it once. The inherited label, tip, visibility and positioning
 * properties are overridden with fixed values and empty setters, and hidden from the property
 * grid. UseNamespace is not stored here; it passes straight through to AsRibbon.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Linq.Expressions;

namespace ObroVik.MSO
{
    /// <summary>
    /// The container of all file menu controls.
    /// </summary>
    [System.Drawing.ToolboxBitmap(typeof (OBDELIXRibbonTabs), "RibbonTabs.bmp")]
    [ToolboxItem(false)]
    [DesignTimeVisible(true)]
    [ComVisible(false)]
    public sealed class OBDELIXRibbonFileMenu : OBDELIXRibbonCustomControl
    {
        /// <summary>
        /// Guards Dispose so the controls collection is disposed at most once, even when Dispose
        /// runs repeatedly.
        /// </summary>
        private bool disposed = false;
        private System.ComponentModel.Container components = null;
        /// <summary>
        /// Child controls, created with this menu as their owner. The field is set for the whole
        /// life of the object and disposed along with the menu.
        /// </summary>
        private OBDELIXRibbonControlCollection controls = null;

			#region	Constructors

        /// <summary>
        /// Creates an <see cref="OBDELIXRibbonFileMenu"/> using the specified container.
        /// </summary>
        public OBDELIXRibbonFileMenu(System.ComponentModel.IContainer container)
        {
            ///
            /// Required for Windows.Forms Class Composition Designer support
            ///
            container.Add(this);
            // Runs only after the menu has joined the container. A null container makes Add throw
            // a NullReferenceException first, so nothing gets initialized.
            InitializeComponent();
        }

        /// <summary>
        /// Creates an <see cref="OBDELIXRibbonFileMenu"/>
        /// </summary>
        public OBDELIXRibbonFileMenu()
        {
            ///
            /// Required for Windows.Forms Class Composition Designer support
            ///
            InitializeComponent();
        }

			#endregion

        /// <summary>
        /// Shared by both constructors. It builds the collection and passes this menu as its owner.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.controls = new OBDELIXRibbonControlCollection(this);
        }

        /// <summary>
        /// Releases the unmanaged resources used by the <see cref="OBDELIXRibbonFileMenu"/> and optionally releases the managed resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Children are released only on an explicit Dispose, not from the finalizer path, and
            // only the first time.
            if (disposing && !disposed)
            {
                disposed = true;
                this.controls.Dispose();
            }

            // Reached on every path, including when disposing is false, so the base class can
            // release its own state.
            base.Dispose(disposing);
        }

			#region	Collections

        /// <summary>
        /// The collection of controls.
        /// </summary>
        [Description("Controls of the ribbon tabs.")]
        [Editor(typeof(OBDELIXRibbonMenuControlCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [TypeConverter(typeof(OBDELIXRibbonControlCollectionConverter))]
        public OBDELIXRibbonControlCollection Controls
        {
            // Returns the same instance as GetControls. Content serialization makes the designer
            // write out the items inside the collection rather than replace the collection itself.
            get { return this.controls; }
        }

        /// <summary>
        /// The container of all controls.
        /// </summary>
        protected override OBDELIXRibbonControlCollection GetControls()
        {
            return this.controls;
        }

        /// <summary>
        /// The container of all controls (only for containers. If null is returned, the control is not a container).
        /// </summary>
        protected override OBDELIXRibbonControlCollection GetItems()
        {
            return null;
        }

			#endregion

			#region	XML properties and events

        /// <summary>
        /// Each overridden property in this region returns a constant and discards assignments. For
        /// example, setting Label to any text still reads back as empty.
        /// </summary>
        [Browsable(false)]
        public override string ScreenTip
        {
            get { return System.String.Empty; }
            set {}
        }

        [Browsable(false)]
        public override string SuperTip
        {
            get { return System.String.Empty; }
            set {}
        }

        /// <summary>
        /// Enabled, ShowLabel, Visible and BuiltIn always read true, whatever value is assigned.
        /// </summary>
        [Browsable(false)]
        public override bool Enabled
        {
            get { return true; }
            set {}
        }

        [Browsable(false)]
        public override bool ShowLabel
        {
            get { return true; }
            set {}
        }

        [Browsable(false)]
        public override string Label
        {
            get { return System.String.Empty; }
            set {}
        }

        [Browsable(false)]
        public override string KeyTip
        {
            get { return System.String.Empty; }
            set {}
        }

        [Browsable(false)]
        public override bool Visible
        {
            get { return true; }
            set {}
        }

        [Browsable(false)]
        public override bool BuiltIn
        {
            get { return true; }
            set {}
        }

        /// <summary>
        /// All four positioning hints always read empty, so these properties cannot place the file
        /// menu relative to other controls.
        /// </summary>
        [Browsable(false)]
        public override string InsertAfterMso
        {
            get { return System.String.Empty; }
            set {}
        }

        [Browsable(false)]
        public override string InsertAfterQ
        {
            get { return System.String.Empty; }
            set {}
        }

        [Browsable(false)]
        public override string InsertBeforeMso
        {
            get { return System.String.Empty; }
            set {}
        }
        [Browsable(false)]
        public override string InsertBeforeQ
        {
            get { return System.String.Empty; }
            set {}
        }

        /// <summary>
        /// Gets or sets a value indicating whether the component qualifies the IDs.
        /// </summary>
        [DefaultValue(false)]
        [Description("")]
        [Browsable(true)]
        public bool UseNamespace
        {
            // Reads and writes go straight to AsRibbon, so this component keeps no copy of the
            // value.
            get { return this.AsRibbon.UseNamespace; }
            set { this.AsRibbon.UseNamespace = value; }
        }

			#endregion

			#region	XML generation

        protected override string GetXmlType()
        {
            // Element name used for this control when the ribbon XML is generated.
            return "fileMenu";
        }
        protected override SortedList GetAttributes()
        {
            // Returns a new empty list on each call, so this element adds no attributes of its
            // own.
            return new SortedList();
        }
        protected override IADXRibbonComponent GetRoot()
        {
            // The menu acts as its own root and does not delegate to a parent.
            return this;
        }
        #endregion
    }
}
