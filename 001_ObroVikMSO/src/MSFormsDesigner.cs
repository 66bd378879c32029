using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	/// <summary>
	/// Common part of the Word and Excel document module designers: the container designer's verbs
	/// and Visual Studio lookups, the MSForms control verb, and the first step of the scans, which
	/// finds the module's document in the active project (ItemFullName). The host-specific
	/// designers then open that document.
	/// </summary>
	internal abstract class MSFormsDesigner : AddinContainerDesigner
	{
		protected MSFormsDesigner() : base()
		{
		}

		/// <summary>
		/// Returns the member of a host's document collection whose full name is docFullName.
		/// </summary>
		internal abstract object FindDocument(object collection, string docFullName);

		private void FindItem(string documentName)
		{
			this.GetDTE();
			if (this.DTEObj == null)
				throw new ApplicationException("Error: The active process of Visual Studio is not found.");
			this.GetFullItemName(documentName);
		}

		/// <summary>
		/// Clears the list and looks the module's document up in the active project.
		/// </summary>
		public virtual void ScanMSFormsControls(ListBox listBox, ADXMSFormsControl control)
		{
			listBox.Items.Clear();
			this.FindItem(((OBDELIXDocumentModule)this.Component).GetDocumentName());
		}

		/// <summary>
		/// Clears the list and the values and looks the document up in the active project.
		/// </summary>
		public virtual void ScanProperties(ListBox listBox, string documentName, ArrayList values)
		{
			listBox.Items.Clear();
			values.Clear();
			this.FindItem(documentName);
		}

		/// <summary>
		/// Adds a component of one of the project's MSForms control types (the concrete
		/// ADXMSFormsControl classes the type discovery service finds), picked in a list.
		/// </summary>
		protected void OnVerbAddMSFormsControl(object sender, EventArgs e)
		{
			IDesignerHost designerHost = GetService(typeof(IDesignerHost)) as IDesignerHost;
			ITypeDiscoveryService discovery = GetService(typeof(ITypeDiscoveryService)) as ITypeDiscoveryService;
			if (designerHost == null)
				return;
			ArrayList types = new ArrayList();
			if (discovery != null)
			{
				foreach (Type type in discovery.GetTypes(typeof(ADXMSFormsControl), false))
				{
					if (!type.IsAbstract && typeof(ADXMSFormsControl).IsAssignableFrom(type) && !types.Contains(type))
						types.Add(type);
				}
			}
			if (types.Count == 0)
			{
				MessageBox.Show("No MSForms control types are found.", "ObroVik .NET", MessageBoxButtons.OK, MessageBoxIcon.Information);
				return;
			}
			Type tComp = null;
			using (Form form = new Form())
			{
				ListBox listBox = new ListBox();
				Button buttonOK = new Button();
				listBox.SetBounds(8, 8, 240, 160);
				listBox.DisplayMember = "FullName";
				listBox.Items.AddRange(types.ToArray());
				listBox.SelectedIndex = 0;
				buttonOK.SetBounds(173, 176, 75, 23);
				buttonOK.Text = "OK";
				buttonOK.DialogResult = DialogResult.OK;
				form.Controls.AddRange(new Control[] { listBox, buttonOK });
				form.AcceptButton = buttonOK;
				form.ClientSize = new Size(256, 207);
				form.FormBorderStyle = FormBorderStyle.FixedDialog;
				form.StartPosition = FormStartPosition.CenterParent;
				form.Text = "Add MSForms Control";
				if (form.ShowDialog() == DialogResult.OK)
					tComp = listBox.SelectedItem as Type;
			}
			if (tComp == null)
				return;
			using (DesignerTransaction tx = designerHost.CreateTransaction("Creating new " + tComp.FullName + "..."))
			{
				IComponent component = designerHost.CreateComponent(tComp);
				tx.Commit();
				ISelectionService selectionService = GetService(typeof(ISelectionService)) as ISelectionService;
				if (selectionService != null)
					selectionService.SetSelectedComponents(new IComponent[] { component });
			}
		}
	}
}
