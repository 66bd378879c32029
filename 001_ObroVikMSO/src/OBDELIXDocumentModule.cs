using System;
using System.ComponentModel;
using System.IO;
using System.Reflection;

namespace ObroVik.MSO
{
	/// <summary>
	/// An additional module tied to a document: it connects its MS Forms control components to
	/// the document (or sheet) whose custom document property PropertyId has the value
	/// PropertyValue, when the host activates such a document.
	/// </summary>
	public abstract class OBDELIXDocumentModule : OBDELIXAddinAdditionalModule
	{
		private string document = String.Empty;
		private string propertyId = String.Empty;
		private string propertyValue = String.Empty;

		[DefaultValue(""), Description("The document the module was designed with.")]
		public string Document
		{
			get { return document; }
			set { document = value == null ? String.Empty : value; }
		}

		[DefaultValue(""), Description("The custom document property that marks the module's documents.")]
		public string PropertyId
		{
			get { return propertyId; }
			set { propertyId = value == null ? String.Empty : value; }
		}

		[DefaultValue(""), Description("The value of PropertyId in the module's documents.")]
		public string PropertyValue
		{
			get { return propertyValue; }
			set { propertyValue = value == null ? String.Empty : value; }
		}

		/// <summary>The file name of Document.</summary>
		public string GetDocumentName()
		{
			return document == String.Empty ? String.Empty : Path.GetFileName(document);
		}

		/// <summary>Connects each MS Forms control component to the control of its name that find gives.</summary>
		protected void ConnectControls(ControlFinder find)
		{
			IContainer container = GetContainer();
			if (container == null) return;
			foreach (IComponent comp in container.Components)
				if (comp is ADXMSFormsControl)
				{
					ADXMSFormsControl control = comp as ADXMSFormsControl;
					control.SetOwner(this);
					object obj = null;
					try { obj = find(control.ControlName); }
					catch { }
					control.ControlObj = obj;
				}
		}

		/// <summary>Disconnects the MS Forms control components.</summary>
		public void ClearControls()
		{
			IContainer container = GetContainer();
			if (container == null) return;
			foreach (IComponent comp in container.Components)
				if (comp is ADXMSFormsControl)
					(comp as ADXMSFormsControl).ControlObj = null;
		}

		protected delegate object ControlFinder(string controlName);

		protected static object GetProperty(object obj, string name, params object[] args)
		{
			return obj.GetType().InvokeMember(name, BindingFlags.GetProperty, null, obj, args.Length == 0 ? null : args);
		}
	}
}
