using System;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace ObroVik.MSO
{
	/// <summary>
	/// A module of its own (loaded by ProgID through the main module's Modules) whose command
	/// bars, controls and shortcuts the main module installs together with its own.
	/// </summary>
	[ToolboxItem(false), Designer(typeof(AddinContainerDesigner), typeof(IRootDesigner))]
	public class OBDELIXAddinAdditionalModule : Component
	{
		private OBDELIXAddinModule mainModule = null;

		public OBDELIXAddinAdditionalModule() {}

		/// <summary>The add-in module that loaded this one.</summary>
		[Browsable(false)]
		public OBDELIXAddinModule MainModule
		{
			get { return mainModule; }
		}

		/// <summary>The container with the module's components; a derived module returns its own.</summary>
		public virtual IContainer GetContainer()
		{
			return null;
		}

		internal void SetMainModule(OBDELIXAddinModule module)
		{
			mainModule = module;
		}

		/// <summary>Hands the module to its MS Forms control components, which report errors through it.</summary>
		internal void InitializeComponents()
		{
			IContainer container = GetContainer();
			if (container != null)
				foreach (IComponent comp in container.Components)
					if (comp is ADXMSFormsControl)
						(comp as ADXMSFormsControl).SetOwner(this);
		}
	}
}
