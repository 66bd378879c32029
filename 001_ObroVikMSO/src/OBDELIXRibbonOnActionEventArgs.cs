using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    /// <summary>
    /// What a ribbon callback passes to a component's DoAction: the control the host raised it
    /// for and, by callback, the pressed state, the host's cancel flag, the selection or the text.
    /// CancelDefault goes back to the host from the repurposed callbacks.
    /// </summary>
    [ComVisible(false)]
    public class OBDELIXRibbonOnActionEventArgs : EventArgs
    {
        private IRibbonControl control;
        private bool pressed = false;
        private bool cancelDefault = false;
        private string selectedId = string.Empty;
        private int selectedIndex = -1;
        private string text = string.Empty;

        public OBDELIXRibbonOnActionEventArgs(IRibbonControl control)
        {
            this.control = control;
        }

        public OBDELIXRibbonOnActionEventArgs(IRibbonControl control, bool cancelDefault)
            : this(control)
        {
            this.cancelDefault = cancelDefault;
        }

        public OBDELIXRibbonOnActionEventArgs(IRibbonControl control, bool pressed, bool cancelDefault)
            : this(control, cancelDefault)
        {
            this.pressed = pressed;
        }

        public OBDELIXRibbonOnActionEventArgs(IRibbonControl control, string selectedId, int selectedIndex)
            : this(control)
        {
            this.selectedId = selectedId;
            this.selectedIndex = selectedIndex;
        }

        public OBDELIXRibbonOnActionEventArgs(IRibbonControl control, string text)
            : this(control)
        {
            this.text = text;
        }

        public IRibbonControl Control
        {
            get { return this.control; }
        }

        public bool Pressed
        {
            get { return this.pressed; }
        }

        public bool CancelDefault
        {
            get { return this.cancelDefault; }
            set { this.cancelDefault = value; }
        }

        public string SelectedId
        {
            get { return this.selectedId; }
        }

        public int SelectedIndex
        {
            get { return this.selectedIndex; }
        }

        public string Text
        {
            get { return this.text; }
        }
    }
}
