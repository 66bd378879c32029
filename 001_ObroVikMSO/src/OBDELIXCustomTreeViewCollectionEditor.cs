/*
 * A modal design-time editor for a list property. EditValue opens a dialog that builds a tree from
 * the list and from the nested Controls collections that the type descriptor finds. Every change
 * goes into the list at once, not on close. Add goes through IDesignerHost inside a designer
 * transaction, and both Add and Remove wrap the list change in the context's change notifications;
 * Remove then destroys the component. After each change the tree is rebuilt from the list, and the
 * property grid follows the selected node.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace ObroVik.MSO
{
	/// <summary>
	/// Collection editor whose dialog shows the members as a tree: each member with the members of
	/// its own Controls collection under it. The top level is the edited collection, changed in
	/// place: Add creates a component of one of GetItemTypes on the design surface and appends it,
	/// Remove takes the selected member out and destroys it; the property grid edits the selected
	/// node.
	/// </summary>
	internal class OBDELIXCustomTreeViewCollectionEditor : UITypeEditor
	{
		/// <summary>
		/// Subclasses list the types Add can create; the empty default leaves the Add button
		/// disabled.
		/// </summary>
		protected virtual Type[] GetItemTypes(ITypeDescriptorContext context)
		{
			return new Type[0];
		}

		/// <summary>
		/// Returns the same list object it received, because the dialog has already changed it in
		/// place; with a missing context, provider or editor service, or a value that is not an
		/// IList, the value comes back with no dialog.
		/// </summary>
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			IList list = value as IList;
			if (context == null || provider == null || list == null)
				return value;
			IWindowsFormsEditorService edSvc = provider.GetService(typeof(IWindowsFormsEditorService)) as IWindowsFormsEditorService;
			if (edSvc == null)
				return value;
			// The form is disposed when the dialog closes; its OK result is not read.
			using (OBDELIXCustomCollectionForm form = new OBDELIXCustomCollectionForm(context, list, this.GetItemTypes(context)))
			{
				edSvc.ShowDialog(form);
			}
			return value;
		}

		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}

		/// <summary>
		/// Holds the context, used for change notifications and the designer host, and the live
		/// list being edited.
		/// </summary>
		internal class OBDELIXCustomCollectionForm : Form
		{
			private ITypeDescriptorContext context;
			private IList list;
			private TreeView treeView;
			private PropertyGrid propertyGrid;
			private Button addButton;
			private Button removeButton;
			private Button closeButton;
			/// <summary>
			/// Gets one item per creatable type, each tagged with its Type.
			/// </summary>
			private ContextMenu addMenu;

			public OBDELIXCustomCollectionForm(ITypeDescriptorContext context, IList list, Type[] itemTypes)
			{
				this.context = context;
				this.list = list;
				this.treeView = new TreeView();
				this.propertyGrid = new PropertyGrid();
				this.addButton = new Button();
				this.removeButton = new Button();
				this.closeButton = new Button();
				this.addMenu = new ContextMenu();
				this.SuspendLayout();
				this.treeView.SetBounds(8, 8, 220, 320);
				this.treeView.HideSelection = false;
				this.treeView.AfterSelect += new TreeViewEventHandler(this.TreeAfterSelect);
				this.propertyGrid.SetBounds(236, 8, 300, 352);
				this.propertyGrid.PropertyValueChanged += new PropertyValueChangedEventHandler(this.GridValueChanged);
				this.addButton.SetBounds(8, 336, 106, 24);
				this.addButton.Text = "&Add";
				this.addButton.Click += new EventHandler(this.AddClick);
				this.removeButton.SetBounds(122, 336, 106, 24);
				this.removeButton.Text = "&Remove";
				this.removeButton.Click += new EventHandler(this.RemoveClick);
				this.closeButton.SetBounds(461, 368, 75, 24);
				this.closeButton.Text = "Close";
				this.closeButton.DialogResult = DialogResult.OK;
				this.AcceptButton = this.closeButton;
				this.CancelButton = this.closeButton;
				this.ClientSize = new Size(544, 400);
				this.Controls.AddRange(new Control[] { this.treeView, this.propertyGrid, this.addButton, this.removeButton, this.closeButton });
				this.FormBorderStyle = FormBorderStyle.FixedToolWindow;
				this.ShowInTaskbar = false;
				this.StartPosition = FormStartPosition.CenterParent;
				this.Text = "Collection Editor";
				// A null itemTypes just leaves the menu empty.
				for (int i = 0; itemTypes != null && i < itemTypes.Length; i++)
				{
					MenuItem item = new MenuItem(itemTypes[i].Name, new EventHandler(this.AddTypeClick));
					item.Tag = itemTypes[i];
					this.addMenu.MenuItems.Add(item);
				}
				this.addButton.Enabled = this.addMenu.MenuItems.Count > 0;
				this.ResumeLayout(false);
				// Filled last, after the controls and the menu exist, with nothing selected.
				this.FillTree(null);
			}

			/// <summary>
			/// Prefers the component's site name; objects with no site show their type name.
			/// </summary>
			private static string NodeText(object value)
			{
				IComponent component = value as IComponent;
				if (component != null && component.Site != null)
					return component.Site.Name;
				return value.GetType().Name;
			}

			/// <summary>
			/// Recurses into any property named Controls whose value is an IEnumerable, so nested
			/// children appear at every depth; objects without such a property become leaves.
			/// </summary>
			private static void AddNodes(TreeNodeCollection nodes, object value)
			{
				TreeNode node = new TreeNode(NodeText(value));
				node.Tag = value;
				nodes.Add(node);
				PropertyDescriptor controls = TypeDescriptor.GetProperties(value)["Controls"];
				IEnumerable children = controls != null ? controls.GetValue(value) as IEnumerable : null;
				if (children != null)
				{
					foreach (object child in children)
						AddNodes(node.Nodes, child);
				}
			}

			/// <summary>
			/// Rebuilds the whole tree from the list and reselects the top-level node whose Tag is
			/// the same reference as selected; passing null leaves no node selected.
			/// </summary>
			private void FillTree(object selected)
			{
				this.treeView.BeginUpdate();
				this.treeView.Nodes.Clear();
				foreach (object value in this.list)
					AddNodes(this.treeView.Nodes, value);
				this.treeView.ExpandAll();
				this.treeView.EndUpdate();
				foreach (TreeNode node in this.treeView.Nodes)
				{
					if (node.Tag == selected)
						this.treeView.SelectedNode = node;
				}
				// With no selection the grid is cleared so it does not keep showing an object that
				// was removed.
				if (this.treeView.SelectedNode == null)
					this.propertyGrid.SelectedObject = null;
				// Only top-level nodes can be removed, because only they are members of the edited
				// list.
				this.removeButton.Enabled = this.treeView.SelectedNode != null && this.treeView.SelectedNode.Parent == null;
			}

			/// <summary>
			/// Applies the same top-level-only remove rule to selections the user makes.
			/// </summary>
			private void TreeAfterSelect(object sender, TreeViewEventArgs e)
			{
				this.propertyGrid.SelectedObject = e.Node != null ? e.Node.Tag : null;
				this.removeButton.Enabled = e.Node != null && e.Node.Parent == null;
			}

			/// <summary>
			/// Refreshes the node text after any grid edit, so a changed site name shows at once.
			/// </summary>
			private void GridValueChanged(object sender, PropertyValueChangedEventArgs e)
			{
				if (this.treeView.SelectedNode != null)
					this.treeView.SelectedNode.Text = NodeText(this.treeView.SelectedNode.Tag);
			}

			private void AddClick(object sender, EventArgs e)
			{
				// With exactly one type, Add creates it directly; with two or more, it drops the
				// type menu below the button.
				if (this.addMenu.MenuItems.Count == 1)
					this.AddTypeClick(this.addMenu.MenuItems[0], e);
				else
					this.addMenu.Show(this.addButton, new Point(0, this.addButton.Height));
			}

			/// <summary>
			/// Errors (such as a type the collection refuses) are shown and undo the creation.
			/// </summary>
			private void AddTypeClick(object sender, EventArgs e)
			{
				// The sender is always a menu item built in the constructor, so its Tag is a Type.
				Type type = (Type)((MenuItem)sender).Tag;
				IDesignerHost host = this.context.GetService(typeof(IDesignerHost)) as IDesignerHost;
				if (host == null)
					return;
				// The transaction groups the creation and the list change into one unit, which
				// Cancel rolls back.
				DesignerTransaction tx = host.CreateTransaction("Adding " + type.Name);
				try
				{
					IComponent component = host.CreateComponent(type);
					// Changing and Changed bracket the list change so the designer registers an
					// edit of the component that owns the property.
					this.context.OnComponentChanging();
					this.list.Add(component);
					this.context.OnComponentChanged();
					tx.Commit();
					// Rebuilds after the commit and selects the new top-level node, which also
					// shows it in the grid.
					this.FillTree(component);
				}
				catch (Exception ex)
				{
					// Any failure, including a list that refuses the type, cancels the transaction
					// and shows the message; the tree is not rebuilt.
					tx.Cancel();
					MessageBox.Show(ex.Message, "ObroVik .NET", MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}

			private void RemoveClick(object sender, EventArgs e)
			{
				TreeNode node = this.treeView.SelectedNode;
				// Ignores child nodes, which belong to nested collections and not to this list.
				if (node == null || node.Parent != null)
					return;
				this.context.OnComponentChanging();
				this.list.Remove(node.Tag);
				this.context.OnComponentChanged();
				// The component is destroyed only after the list change is announced; an object
				// that is not a component is just dropped from the list.
				IDesignerHost host = this.context.GetService(typeof(IDesignerHost)) as IDesignerHost;
				if (host != null && node.Tag is IComponent)
					host.DestroyComponent((IComponent)node.Tag);
				// Rebuilds with nothing selected, which also clears the grid and disables Remove.
				this.FillTree(null);
			}
		}
	}
}
