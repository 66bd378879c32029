using System;
using System.ComponentModel;

namespace ObroVik.MSO
{
	/// <summary>
	/// A built-in Office control (Id) that the add-in takes over: the module marks it with
	/// ControlTag, so that a command bar button with the same tag gets its clicks, and with
	/// DisableStandardAction points its action at the add-in instead of Office's own.
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(false), Designer(typeof(OBDELIXBuiltInControlDesigner))]
	public class OBDELIXBuiltInControl : Component
	{
		private OBDELIXAddinModule addinModule = null;
		private ICommandBarControl controlObj = null;
		private OBDELIXCommandBar commandBar = null;
		private int id = 1;
		private string controlTag = Guid.NewGuid().ToString();
		private bool disableStandardAction = false;

		public OBDELIXBuiltInControl() {}

		public OBDELIXBuiltInControl(IContainer container)
		{
			container.Add(this);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
				ControlObj = null;
			base.Dispose(disposing);
		}

		[DefaultValue(1), Description("The ID of the built-in control.")]
		public int Id
		{
			get { return id; }
			set { id = value; }
		}

		[Description("The tag the control is marked with in the host.")]
		public string ControlTag
		{
			get { return controlTag; }
			set { controlTag = value; UpdateOfficeTag(); }
		}

		[DefaultValue(null), Description("The command bar the control is looked for in; null means all bars.")]
		public OBDELIXCommandBar CommandBar
		{
			get { return commandBar; }
			set { commandBar = value; }
		}

		[DefaultValue(false), Description("Disables the action of the built-in control.")]
		public bool DisableStandardAction
		{
			get { return disableStandardAction; }
			set { disableStandardAction = value; }
		}

		[Browsable(false), DefaultValue(null)]
		public object ControlObj
		{
			get { return controlObj; }
			set
			{
				if (controlObj != null && !Object.ReferenceEquals(controlObj, value))
					Globals.ReleaseComObject(controlObj);
				controlObj = value as ICommandBarControl;
			}
		}

		[Browsable(false)]
		public bool IsConnected
		{
			get { return controlObj != null; }
		}

		internal OBDELIXAddinModule AddinModule
		{
			get { return addinModule; }
			set { addinModule = value; }
		}

		internal void UpdateOfficeTag()
		{
			if (controlObj != null)
				try { controlObj.Tag = controlTag; } catch { }
		}
	}
}
