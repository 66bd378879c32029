using System;
using System.ComponentModel.Design;

namespace ObroVik.MSO
{
	/// <summary>
	/// Root designer of an Excel automation add-in module (OBDELIXExcelAddinModule). It is a
	/// container designer, with its licence check; the module holds no command bars, ribbon
	/// controls or image lists, so it offers only the About verb and has no image indexes to keep
	/// in step.
	/// </summary>
	internal class ExcelAddinModuleDesigner : AddinContainerDesigner
	{
		private DesignerVerbCollection verbCollection = null;

		public ExcelAddinModuleDesigner() : base()
		{
		}

		public override DesignerVerbCollection Verbs
		{
			get
			{
				if (this.verbCollection == null)
					this.verbCollection = new DesignerVerbCollection(new DesignerVerb[] {
						new DesignerVerb("About...", new EventHandler(OnVerbAbout)) });
				return this.verbCollection;
			}
		}

		protected override void ComponentPropertyChanged(object sender, ComponentChangedEventArgs e)
		{
		}

		protected override void ComponentRemoving(object sender, ComponentEventArgs e)
		{
		}
	}
}
