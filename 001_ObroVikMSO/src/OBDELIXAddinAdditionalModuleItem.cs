/*
 * Holds one entry of an additional-module list: a ProgID that is never null, an Enabled flag that
 * starts true, and the loaded module, which can be changed only through the internal SetModule.
 */
using System;
using System.ComponentModel;

namespace ObroVik.MSO
{
	/// <summary>
	/// An entry of the main module's Modules: the ProgID of an additional module to load, and the
	/// module once loaded.
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(false)]
	public class OBDELIXAddinAdditionalModuleItem : Component
	{
		private string moduleProgID = String.Empty;
		private bool enabled = true;
		private OBDELIXAddinAdditionalModule module = null;

		public OBDELIXAddinAdditionalModuleItem() {}

		/// <summary>
		/// Joins the given container. A null container makes Add throw.
		/// </summary>
		public OBDELIXAddinAdditionalModuleItem(IContainer container)
		{
			container.Add(this);
		}

		[DefaultValue(""), Editor(typeof(OBDELIXProgIdEditor), typeof(System.Drawing.Design.UITypeEditor)),
		Description("The ProgID (or full type name) of the additional module.")]
		public string ModuleProgID
		{
			get { return moduleProgID; }
			// A null assignment is stored as the empty string. Readers can then compare
			// ModuleProgID without a null check, and the declared DefaultValue of empty matches.
			set { moduleProgID = value == null ? String.Empty : value; }
		}

		[DefaultValue(true), Description("Specifies whether the module is loaded.")]
		public bool Enabled
		{
			get { return enabled; }
			set { enabled = value; }
		}

		[Browsable(false)]
		public OBDELIXAddinAdditionalModule Module
		{
			get { return module; }
		}

		internal void SetModule(OBDELIXAddinAdditionalModule module)
		{
			this.module = module;
		}
	}
}
