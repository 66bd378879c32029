using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	/// <summary>
	/// Collection editor whose form shows the members as a tree: each member with the members of
	/// its own Controls collection under it. The top level is the edited collection; the Add
	/// button offers the editor's item types, and the property grid edits the selected node.
	/// </summary>
	internal class OBDELIXCustomTreeViewCollectionEditor : CollectionEditor
	{
		public OBDELIXCustomTreeViewCollectionEditor(Type type) : base(type)
		{
		}

		protected override CollectionForm CreateCollectionForm()
		{
			return new OBDELIXCustomCollectionForm(this);
		}

		internal class OBDELIXCustomCollectionForm : CollectionForm
		{
			private TreeView treeView;
			private PropertyGrid propertyGrid;
			private Button addButton;
			private Button removeButton;
			private Button okButton;
			private Button cancelButton;
			private ContextMenu addMenu;
			private ArrayList items = new ArrayList();

			public OBDELIXCustomCollectionForm(CollectionEditor editor) : base(editor)
			{
				this.treeView = new TreeView();
				this.propertyGrid = new PropertyGrid();
				this.addButton = new Button();
				this.removeButton = new Button();
				this.okButton = new Button();
				this.cancelButton = new Button();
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
				this.okButton.SetBounds(380, 368, 75, 24);
				this.okButton.Text = "OK";
				this.okButton.Click += new EventHandler(this.OkClick);
				this.cancelButton.SetBounds(461, 368, 75, 24);
				this.cancelButton.Text = "Cancel";
				this.cancelButton.DialogResult = DialogResult.Cancel;
				this.AcceptButton = this.okButton;
				this.CancelButton = this.cancelButton;
				this.ClientSize = new Size(544, 400);
				this.Controls.AddRange(new Control[] { this.treeView, this.propertyGrid, this.addButton, this.removeButton, this.okButton, this.cancelButton });
				this.FormBorderStyle = FormBorderStyle.FixedToolWindow;
				this.ShowInTaskbar = false;
				this.StartPosition = FormStartPosition.CenterParent;
				this.Text = "Collection Editor";
				this.ResumeLayout(false);
			}

			protected override void OnEditValueChanged()
			{
				this.items = new ArrayList(this.Items);
				this.addMenu.MenuItems.Clear();
				Type[] types = this.NewItemTypes;
				if (types != null)
				{
					for (int i = 0; i < types.Length; i++)
					{
						MenuItem item = new MenuItem(types[i].Name, new EventHandler(this.AddTypeClick));
						item.Tag = types[i];
						this.addMenu.MenuItems.Add(item);
					}
				}
				this.addButton.Enabled = this.addMenu.MenuItems.Count > 0;
				this.FillTree(null);
			}

			private static string NodeText(object value)
			{
				IComponent component = value as IComponent;
				if (component != null && component.Site != null)
					return component.Site.Name;
				return value.GetType().Name;
			}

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

			private void FillTree(object selected)
			{
				this.treeView.BeginUpdate();
				this.treeView.Nodes.Clear();
				for (int i = 0; i < this.items.Count; i++)
					AddNodes(this.treeView.Nodes, this.items[i]);
				this.treeView.ExpandAll();
				this.treeView.EndUpdate();
				foreach (TreeNode node in this.treeView.Nodes)
				{
					if (node.Tag == selected)
						this.treeView.SelectedNode = node;
				}
				if (this.treeView.SelectedNode == null)
					this.propertyGrid.SelectedObject = null;
				this.removeButton.Enabled = this.treeView.SelectedNode != null && this.treeView.SelectedNode.Parent == null;
			}

			private void TreeAfterSelect(object sender, TreeViewEventArgs e)
			{
				this.propertyGrid.SelectedObject = e.Node != null ? e.Node.Tag : null;
				this.removeButton.Enabled = e.Node != null && e.Node.Parent == null;
			}

			private void GridValueChanged(object sender, PropertyValueChangedEventArgs e)
			{
				if (this.treeView.SelectedNode != null)
					this.treeView.SelectedNode.Text = NodeText(this.treeView.SelectedNode.Tag);
			}

			private void AddClick(object sender, EventArgs e)
			{
				if (this.addMenu.MenuItems.Count == 1)
					this.AddTypeClick(this.addMenu.MenuItems[0], e);
				else
					this.addMenu.Show(this.addButton, new Point(0, this.addButton.Height));
			}

			private void AddTypeClick(object sender, EventArgs e)
			{
				object value = this.CreateInstance((Type)((MenuItem)sender).Tag);
				if (value != null)
				{
					this.items.Add(value);
					this.FillTree(value);
				}
			}

			private void RemoveClick(object sender, EventArgs e)
			{
				TreeNode node = this.treeView.SelectedNode;
				if (node != null && node.Parent == null && this.CanRemoveInstance(node.Tag))
				{
					this.items.Remove(node.Tag);
					this.DestroyInstance(node.Tag);
					this.FillTree(null);
				}
			}

			private void OkClick(object sender, EventArgs e)
			{
				this.Items = this.items.ToArray();
				this.DialogResult = DialogResult.OK;
			}
		}
	}
}
