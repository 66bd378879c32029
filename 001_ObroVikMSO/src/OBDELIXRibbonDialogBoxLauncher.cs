/*
 * Defines a dialog box launcher for the Ribbon. Its designer properties forward to the AsRibbon
 * object, and it produces Ribbon XML through GetXmlType, GetWrappedXmlType and GetAttributes. It
 * has no items and no child controls. A click reaches DoInternalAction, which raises OnAction with
 * the same re-entry guard and error routing that the drop-down uses. The attribute map names
 * callbacks only for a custom control. A built-in one gets its idMso and, unless its owner is also
 * built-in, getVisible.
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
    public class OBDELIXRibbonDialogBoxLauncher : OBDELIXRibbonCustomControl
    {
        #region Development time only properties and methods
        [Description("Occurs when the user clicks the control.")]
        public event OBDELIXRibbonOnAction_EventHandler OnAction;

        [Browsable(true), DefaultValue(OBDELIXRibbons.msrOutlookMailRead | OBDELIXRibbons.msrOutlookMailCompose | OBDELIXRibbons.msrExcelWorkbook | OBDELIXRibbons.msrWordDocument | OBDELIXRibbons.msrAccessDatabase | OBDELIXRibbons.msrPowerPointPresentation)]
        [Description("Ribbon types for which the Ribbon control will be shown.")]
        [Editor(typeof(OBDELIXRibbonsEditor), typeof(UITypeEditor))]
        [TypeConverter(typeof(OBDELIXRibbonsConvertor))]
        public OBDELIXRibbons Ribbons
        {
            get { return this.AsRibbon.Ribbons; }
            set { this.AsRibbon.Ribbons = value; }
        }
        [Browsable(true), DefaultValue(""), Description("A string value representing the control's Id.")]
        public string Id
        {
            get { return this.AsRibbon.Id; }
            set { this.AsRibbon.Id = value; }
        }
        [Browsable(true), DefaultValue(""), Description("A string value representing the Id of a built-in Ribbon control.")]
        public string IdMso
        {
            get { return this.AsRibbon.IdMso; }
            set { this.AsRibbon.IdMso = value; }
	    }
        [Browsable(true), DefaultValue(true), Description("True if the control is enabled.")]
        public bool Enabled
        {
            get { return this.AsRibbon.Enabled; }
            set { this.AsRibbon.Enabled = value; }
        }
	    [Browsable(true), DefaultValue(""), Description("Returns or sets a string value indicating the key or key combination to be pressed on the keyboard in order to access the control.")]
	    public string KeyTip
	    {
		    get { return this.AsRibbon.KeyTip; }
		    set { this.AsRibbon.KeyTip = value; }
	    }
	    [Browsable(true), DefaultValue(true), Description("True if the control is visible.")]
	    public bool Visible
	    {
		    get { return this.AsRibbon.Visible; }
		    set { this.AsRibbon.Visible = value; }
	    }
	    [Browsable(true), DefaultValue(""), Description("The text string shown when the user moves the mouse pointer over the control.")]
	    public string SuperTip
	    {
		    get { return this.AsRibbon.SuperTip; }
		    set { this.AsRibbon.SuperTip = value; }
	    }
	    [Browsable(true), DefaultValue(""), Description("The text string shown when the user moves the mouse pointer over the control.")]
	    public string ScreenTip
	    {
		    get { return this.AsRibbon.ScreenTip; }
		    set { this.AsRibbon.ScreenTip = value; }
	    }
        #endregion

        #region Runtime again
        /// <summary>
        /// Only marks the object as disposed. This class owns no collection that needs releasing.
        /// </summary>
        private bool disposed = false;
        private IContainer components = null;
        /// <summary>
        /// Set while OnAction runs, so a nested action does not call the handler again.
        /// </summary>
        private bool inUse = false;

        /// <summary>
        /// Registers the component with the container before initialising it.
        /// </summary>
        public OBDELIXRibbonDialogBoxLauncher(System.ComponentModel.IContainer container)
        {
            container.Add(this);
            InitializeComponent();
        }

        public OBDELIXRibbonDialogBoxLauncher()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Nothing beyond the flag is released here. The base Dispose is always called.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && !disposed)
            {
                disposed = true;
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }

        protected override string GetXmlType()
        {
            return "dialogBoxLauncher"; //Do not localize
        }

        /// <summary>
        /// Unlike the drop-down, nothing is recorded before the handler runs. The third argument is
        /// always passed as false.
        /// </summary>
        protected override void DoInternalAction(OBDELIXRibbonOnActionEventArgs e)
        {
            if (this.OnAction != null && !inUse)
            {
                this.inUse = true;
                try
                {
                    this.OnAction(this, e.Control, false);
                }
                catch (Exception ex)
                {
                    // Handler failures are wrapped and sent to the module's DoError instead of
                    // being passed on to the caller.
                    this.AsRibbon.OBDELIXModule.DoError(this, OBDELIXExternalException.Wrap(ex));
                }
                finally
                {
                    // Cleared in finally so that one failing handler does not block later clicks.
                    this.inUse = false;
                }
            }
        }

        protected override System.Collections.SortedList GetAttributes()
        {
            System.Collections.SortedList attrs = new System.Collections.SortedList();
            IADXRibbonComponent comp = this.AsRibbon;
            // For a built-in launcher only idMso is written. The early return below also drops
            // getVisible when the owner is built-in too.
            if (IdMso != string.Empty)
            {
                attrs["idMso"] = comp.IdMso; //Do not localize
                if (this.AsRibbon.Collection.Owner.AsRibbon.IdMso != string.Empty) return attrs;
            }
            else
            {
                // The ID is written as qualified idQ with the "default:" prefix when the module
                // has a namespace, otherwise as a plain id.
                if (comp.OBDELIXModule.Namespace != string.Empty)
                    attrs["idQ"] = "default:" + comp.Id; //Do not localize
                else attrs["id"] = comp.Id; //Do not localize

                attrs["getEnabled"] = "getEnabled_Callback"; //Do not localize
                attrs["getKeytip"] = "getKeytip_Callback"; //Do not localize
                attrs["getSupertip"] = "getSuperTip_Callback"; //Do not localize
                attrs["getScreentip"] = "getScreenTip_Callback"; //Do not localize
                // Clicks use onActionCommon_Callback, whereas the drop-down's selection uses
                // onActionSelected_Callback.
                attrs["onAction"] = "onActionCommon_Callback"; //Do not localize
            }
            // Written for every custom launcher and for a built-in one whose owner is not
            // built-in.
            attrs["getVisible"] = "getVisible_Callback"; //Do not localize

            return attrs;
        }

        /// <summary>
        /// Needs an owner in the containing collection in order to reach the root.
        /// </summary>
        protected override OBDELIXRibbonCustomControl GetRoot()
        {
            return this.AsRibbon.Collection.Owner.AsRibbon.Root;
        }

        protected override OBDELIXRibbonControlCollection GetControls()
        {
            return null;
        }

        protected override OBDELIXRibbonControlCollection GetItems()
        {
            return null;
        }

        /// <summary>
        /// Supplies "button" as the wrapped XML type alongside the "dialogBoxLauncher" element
        /// type.
        /// </summary>
        protected override string GetWrappedXmlType()
        {
            return "button"; //do not Localize
        }
        #endregion
    }
}
