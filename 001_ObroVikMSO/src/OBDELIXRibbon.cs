/*
 * Supplies the design-time collection editors for ribbon controls, each one limiting which control
 * types its Add button can create. The shared base class keeps a count of open editor forms on the
 * root AddinModuleDesigner's EditRibbonControls: it adds one when a form is built and takes one
 * away when that form closes. Every editor form is restyled the same way. Help and Cancel are
 * hidden, OK becomes a Close button, and the border is fixed. Subclasses only fill in the list of
 * types. The advanced editor stands apart: it skips the counter and hides the add and remove
 * buttons.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Microsoft.Win32;
using Extensibility;

namespace ObroVik.MSO {
	#region OBDELIXRibbonBaseControlCollectionEditor
	internal class OBDELIXRibbonBaseControlCollectionEditor : System.ComponentModel.Design.CollectionEditor {
		/// <summary>
		/// Stays null until a subclass constructor assigns it, and CreateNewItemTypes hands it back
		/// unchanged.
		/// </summary>
		protected System.Type[] types = null;
		public OBDELIXRibbonBaseControlCollectionEditor(Type type) : base(type) {
		}

		/// <summary>
		/// The types returned here are the ones the editor's Add button offers, so each subclass
		/// decides what may be added to the collection it edits.
		/// </summary>
		protected override System.Type[] CreateNewItemTypes() {
			return this.types;
		}
		private void Form1_Closed(object sender, System.EventArgs e) {
			
		}
		/// <summary>
		/// Balances the increment in CreateCollectionForm, so the designer's count drops when an
		/// editor form closes. If the root designer is not an AddinModuleDesigner, nothing changes.
		/// </summary>
		private void FormClosed(object sender, System.EventArgs e) {
			System.ComponentModel.Design.IDesignerHost host =
				base.GetService(typeof(System.ComponentModel.Design.IDesignerHost)) as System.ComponentModel.Design.IDesignerHost;
			AddinModuleDesigner mdi = host.GetDesigner(host.RootComponent) as AddinModuleDesigner;
			if (mdi != null)
				mdi.EditRibbonControls--;
		}
		/// <summary>
		/// Raises the designer's open-editor count before the form exists, then subscribes
		/// FormClosed so the count comes back down when this form closes.
		/// </summary>
		protected override System.ComponentModel.Design.CollectionEditor.CollectionForm CreateCollectionForm() {
			System.ComponentModel.Design.IDesignerHost host =
				base.GetService(typeof(System.ComponentModel.Design.IDesignerHost)) as System.ComponentModel.Design.IDesignerHost;
			AddinModuleDesigner mdi = host.GetDesigner(host.RootComponent) as AddinModuleDesigner;
			if (mdi != null)
				mdi.EditRibbonControls++;
			System.ComponentModel.Design.CollectionEditor.CollectionForm f = base.CreateCollectionForm();
			f.Closed +=new System.EventHandler(this.FormClosed);
			Form f1 = f as Form;
			f1.Text = "IADXRibbonComponent Collection Editor";
			// Base-form controls are matched by their Name, so a name that does not occur on the
			// form is just not touched.
			foreach(Control cntrl in  f1.Controls) {
				switch (cntrl.Name) {
					case "helpButton":
						cntrl.Visible = false;
						break;
					case "cancelButton":
						cntrl.Visible = false;
						break;
					case "okButton":
						cntrl.Text = "Close";
						// Renames the remaining confirm button and moves it 130 pixels to the
						// right.
						cntrl.Left += 130;
						break;
					case "membersLabel":
						cntrl.Text = "Controls";
						break;
				}
			}
			// A fixed tool-window border keeps the editor from being resized.
			f1.FormBorderStyle = FormBorderStyle.FixedToolWindow;
			return f;
		}
	}
	#endregion
	#region OBDELIXRibbonTabSetControlCollectionEditor
	/// <summary>
	/// Top-level editor whose Add button creates only tab sets.
	/// </summary>
	internal class OBDELIXRibbonTabSetControlCollectionEditor : OBDELIXRibbonBaseControlCollectionEditor {
		public OBDELIXRibbonTabSetControlCollectionEditor(Type type) : base(type) {
			this.types = new Type[] {typeof(OBDELIXRibbonTabSet)};
		}
	}
	#endregion
	#region OBDELIXRibbonTabsControlCollectionEditor
	internal class OBDELIXRibbonTabsControlCollectionEditor : OBDELIXRibbonBaseControlCollectionEditor {
		public OBDELIXRibbonTabsControlCollectionEditor(Type type) : base(type) {
			this.types = new Type[] { typeof(OBDELIXRibbonTab) };
		}
	}
	#endregion
	#region OBDELIXRibbonTabControlCollectionEditor
	/// <summary>
	/// Editor for a tab's contents, which can create only groups.
	/// </summary>
	internal class OBDELIXRibbonTabControlCollectionEditor : OBDELIXRibbonBaseControlCollectionEditor {
		public OBDELIXRibbonTabControlCollectionEditor(Type type) : base(type) {
			this.types = new Type[] { typeof(OBDELIXRibbonGroup) };
		}
	}
	#endregion
	#region OBDELIXRibbonGroupControlCollectionEditor
	/// <summary>
	/// A group accepts the widest range of types: buttons, inputs, galleries, menus and container
	/// controls.
	/// </summary>
	internal class OBDELIXRibbonGroupControlCollectionEditor : OBDELIXRibbonBaseControlCollectionEditor {
		public OBDELIXRibbonGroupControlCollectionEditor(Type type) : base(type) {
			this.types = new Type[] {	typeof(OBDELIXRibbonButton), typeof(OBDELIXRibbonCheckBox),
										typeof(OBDELIXRibbonLabelControl), typeof(OBDELIXRibbonSeparator),
										typeof(OBDELIXRibbonToggleButton), typeof(OBDELIXRibbonEditBox),
										typeof(OBDELIXRibbonComboBox), typeof(OBDELIXRibbonDropDown),
										typeof(OBDELIXRibbonGallery), typeof(OBDELIXRibbonMenu),
										typeof(OBDELIXRibbonSplitButton), typeof(OBDELIXRibbonSplitToggleButton),
										typeof(OBDELIXRibbonButtonGroup), typeof(OBDELIXRibbonBox),
										typeof(OBDELIXRibbonDynamicMenu)};
		}
	}
	#endregion
	#region OBDELIXRibbonGalleryControlsCollectionEditor
	/// <summary>
	/// Gallery items can only be buttons.
	/// </summary>
	internal class OBDELIXRibbonGalleryControlsCollectionEditor : OBDELIXRibbonBaseControlCollectionEditor {
		public OBDELIXRibbonGalleryControlsCollectionEditor(Type type) : base(type) {
			this.types = new Type[] { typeof(OBDELIXRibbonButton)};
		}
	}
	#endregion
	#region OBDELIXRibbonAdvancedControlsCollectionEditor
	/// <summary>
	/// Derives straight from CollectionEditor, not from the base editor, so opening it leaves the
	/// designer's EditRibbonControls count unchanged.
	/// </summary>
	internal class OBDELIXRibbonAdvancedControlsCollectionEditor : System.ComponentModel.Design.CollectionEditor {
		private System.Type[] types = null;
		public OBDELIXRibbonAdvancedControlsCollectionEditor(Type type) : base(type){
			this.types = new Type[] { typeof(OBDELIXRibbonButton),};
		}

		protected override Type[] CreateNewItemTypes() {
			return this.types;
		}

		protected override System.ComponentModel.Design.CollectionEditor.CollectionForm CreateCollectionForm() {
			System.ComponentModel.Design.CollectionEditor.CollectionForm f = base.CreateCollectionForm();
			Form f1 = f as Form;
			f1.Text = "IADXRibbonComponent Collection Editor";
			foreach(Control cntrl in  f1.Controls) {
				switch (cntrl.Name) {
					case "helpButton":
						cntrl.Visible = false;
						break;
					case "cancelButton":
						cntrl.Visible = false;
						break;
					case "okButton":
						cntrl.Text = "Close";
						cntrl.Left += 130;
						break;
					// Hiding the add, add-down and remove buttons leaves existing items editable
					// but prevents items from being added or removed through this form.
					case "addDownButton":
						cntrl.Visible = false;
						break;
					case "removeButton":
						cntrl.Visible = false;
						break;
					case "addButton":
						cntrl.Visible = false;
						break;
					case "membersLabel":
						cntrl.Text = "Controls";
						break;
				}
			}
			f1.FormBorderStyle = FormBorderStyle.FixedToolWindow;
			return f;
		}
	}
	#endregion
	#region OBDELIXRibbonMenuControlCollectionEditor
	/// <summary>
	/// Menus can nest further menus, and they take a menu separator rather than a group separator.
	/// </summary>
	internal class OBDELIXRibbonMenuControlCollectionEditor : OBDELIXRibbonBaseControlCollectionEditor {
		public OBDELIXRibbonMenuControlCollectionEditor(Type type) : base(type) {
			this.types = new Type[] { typeof(OBDELIXRibbonButton), typeof(OBDELIXRibbonMenu),
										typeof(OBDELIXRibbonMenuSeparator), typeof(OBDELIXRibbonGallery),
										typeof(OBDELIXRibbonToggleButton), typeof(OBDELIXRibbonSplitButton),
										typeof(OBDELIXRibbonSplitToggleButton) };
		}
	}
	#endregion
}
