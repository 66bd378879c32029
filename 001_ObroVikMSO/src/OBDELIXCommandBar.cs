using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Reflection;

namespace ObroVik.MSO
{
	/// <summary>
	/// A command bar of the host, created by the module (or found by its name) when the host is
	/// one of SupportedApps. Its properties are kept here and pushed to the host's bar once the
	/// module has connected it (CommandBarObj); its controls are added to that bar in the order
	/// of Controls.
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(true), Designer(typeof(OBDELIXCommandBarDesigner))]
	public class OBDELIXCommandBar : Component
	{
		private const OBDELIXOfficeHostApp allApps = OBDELIXOfficeHostApp.ohaExcel | OBDELIXOfficeHostApp.ohaWord
			| OBDELIXOfficeHostApp.ohaOutlook | OBDELIXOfficeHostApp.ohaPowerPoint | OBDELIXOfficeHostApp.ohaAccess
			| OBDELIXOfficeHostApp.ohaProject | OBDELIXOfficeHostApp.ohaFrontPage | OBDELIXOfficeHostApp.ohaMapPoint
			| OBDELIXOfficeHostApp.ohaVisio | OBDELIXOfficeHostApp.ohaPublisher | OBDELIXOfficeHostApp.ohaInfoPath;

		private OBDELIXAddinModule addinModule = null;
		private ICommandBar commandBarObj = null;
		private OBDELIXBaseControlCollection controls;
		/// <summary>Set by bar kinds that are always used where the host has a ribbon.</summary>
		protected bool ribbonSupport = false;

		private string commandBarName = String.Empty;
		private string commandBarNameLocal = String.Empty;
		private string commandBarTag = Guid.NewGuid().ToString();
		private string description = String.Empty;
		private OBDELIXMsoBarPosition position = OBDELIXMsoBarPosition.obdelixMsoBarTop;
		private bool temporary = false;
		private bool visible = true;
		private bool enabled = true;
		private bool useForRibbon = false;
		private OBDELIXOfficeHostApp supportedApps = allApps;
		private int left = -1;
		private int top = -1;
		private int rowIndex = -1;
		private int updateCounter = 0;

		public OBDELIXCommandBar()
		{
			controls = new OBDELIXBaseControlCollection(this);
		}

		public OBDELIXCommandBar(IContainer container) : this()
		{
			container.Add(this);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
				CommandBarObj = null;
			base.Dispose(disposing);
		}

		#region Host access

		private object GetHostValue(string name, object defaultValue)
		{
			try
			{
				return commandBarObj.GetType().InvokeMember(name, BindingFlags.GetProperty, null, commandBarObj, null);
			}
			catch { return defaultValue; }
		}

		private void SetHostValue(string name, object value)
		{
			if (commandBarObj != null)
				try
				{
					commandBarObj.GetType().InvokeMember(name, BindingFlags.SetProperty, null, commandBarObj, new object[] { value });
				}
				catch { }
		}

		#endregion

		#region Properties

		[DefaultValue(""), Description("Returns or sets the name of the command bar.")]
		public string CommandBarName
		{
			get { return commandBarName; }
			set { commandBarName = value == null ? String.Empty : value; }
		}

		/// <summary>The name the bar has in the host.</summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public string CommandBarNameLocal
		{
			get { return _IsConnected ? Convert.ToString(GetHostValue("NameLocal", commandBarNameLocal)) : commandBarNameLocal; }
			set { commandBarNameLocal = value; SetHostValue("NameLocal", value); }
		}

		[Description("A unique string the add-in records the command bar under.")]
		public string CommandBarTag
		{
			get { return commandBarTag; }
			set { commandBarTag = value; }
		}

		[DefaultValue(""), Description("Returns or sets the description of the command bar.")]
		public string Description
		{
			get { return description; }
			set { description = value; }
		}

		[DefaultValue(OBDELIXMsoBarPosition.obdelixMsoBarTop), Description("Returns or sets the position of the command bar.")]
		public OBDELIXMsoBarPosition Position
		{
			get { return _IsConnected ? (OBDELIXMsoBarPosition)Convert.ToInt32(GetHostValue("Position", position)) : position; }
			set { position = value; SetHostValue("Position", value); }
		}

		[DefaultValue(false), Description("Returns or sets whether the host deletes the command bar when it closes.")]
		public bool Temporary
		{
			get { return temporary; }
			set { temporary = value; }
		}

		[DefaultValue(true), Description("Returns or sets whether the command bar is visible.")]
		public virtual bool Visible
		{
			get { return _IsConnected ? commandBarObj.Visible : visible; }
			set { SetVisible(value); }
		}

		[Browsable(false), DefaultValue(true)]
		public bool Enabled
		{
			get { return _IsConnected ? commandBarObj.Enabled : enabled; }
			set
			{
				enabled = value;
				if (_IsConnected)
					try { commandBarObj.Enabled = value; } catch { }
			}
		}

		[Description("True if the command bar is shown where the host has the ribbon UI."), DefaultValue(false)]
		public virtual bool UseForRibbon
		{
			get { return useForRibbon || ribbonSupport; }
			set { useForRibbon = value; }
		}

		[Description("Returns or sets the host applications the command bar is created in.")]
		[Editor(typeof(OBDELIXSupportedAppsEditor), typeof(UITypeEditor))]
		[TypeConverter(typeof(OBDELIXHostAppSetConvertor))]
		public virtual OBDELIXOfficeHostApp SupportedApps
		{
			get { return supportedApps; }
			set { supportedApps = value; }
		}

		[Browsable(false), DefaultValue(-1)]
		public int Left
		{
			get { return _IsConnected ? Convert.ToInt32(GetHostValue("Left", left)) : left; }
			set { left = value; SetHostValue("Left", value); }
		}

		[Browsable(false), DefaultValue(-1)]
		public int Top
		{
			get { return _IsConnected ? Convert.ToInt32(GetHostValue("Top", top)) : top; }
			set { top = value; SetHostValue("Top", value); }
		}

		[Browsable(false), DefaultValue(-1)]
		public int RowIndex
		{
			get { return _IsConnected ? Convert.ToInt32(GetHostValue("RowIndex", rowIndex)) : rowIndex; }
			set { rowIndex = value; SetHostValue("RowIndex", value); }
		}

		/// <summary>Where the host stores the bar, e.g. Word's template path.</summary>
		[Browsable(false)]
		public string Context
		{
			get { return _IsConnected ? Convert.ToString(GetHostValue("Context", String.Empty)) : String.Empty; }
		}

		[Browsable(false)]
		public bool BuiltIn
		{
			get { return _IsConnected && commandBarObj.BuiltIn; }
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Editor(typeof(OBDELIXCommandBarCollectionEditor), typeof(UITypeEditor))]
		[Description("The controls of the command bar.")]
		public OBDELIXBaseControlCollection Controls
		{
			get { return controls; }
		}

		[Browsable(false), DefaultValue(0)]
		public int UpdateCounter
		{
			get { return updateCounter; }
			set { updateCounter = value; }
		}

		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public object CommandBarObj
		{
			get { return commandBarObj; }
			set
			{
				if (commandBarObj != null && !Object.ReferenceEquals(commandBarObj, value))
					Globals.ReleaseComObject(commandBarObj);
				commandBarObj = value as ICommandBar;
			}
		}

		[Browsable(false)]
		public bool IsConnected
		{
			get { return commandBarObj != null; }
		}

		internal bool _IsConnected
		{
			get { return commandBarObj != null; }
		}

		internal OBDELIXAddinModule AddinModule
		{
			get { return addinModule; }
			set { addinModule = value; }
		}

		#endregion

		#region Methods

		internal void SetVisible(bool value)
		{
			visible = value;
			if (_IsConnected)
				try { commandBarObj.Visible = value; } catch { }
		}

		/// <summary>
		/// Pushes the stored position and state to a bar the module has just created or found
		/// (forceUpdate also to a bar the host kept), and records a permanent bar under
		/// regKey\CommandBars\CommandBarTag with its name, for the next start and the debris scan.
		/// </summary>
		internal void SetProperties(string regKey, bool forceUpdate)
		{
			if (!_IsConnected) return;
			if (!BuiltIn)
			{
				if (left != -1) Left = left;
				if (top != -1) Top = top;
				if (rowIndex != -1) RowIndex = rowIndex;
				Enabled = enabled;
				SetVisible(visible);
			}
			if (!temporary && regKey != String.Empty)
				using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.CreateKey(regKey + "\\CommandBars\\" + commandBarTag))
					if (key.CurrentKey != null)
						key.CurrentKey.SetValue(String.Empty, commandBarName);
		}

		/// <summary>
		/// Connects the controls again to the host bar the bar is connected to now (another
		/// window's bar), finding each by its tag, or by its Id for a built-in one.
		/// </summary>
		internal void ReconnectControls()
		{
			ReconnectControls(controls, commandBarObj);
		}

		private void ReconnectControls(OBDELIXBaseControlCollection list, ICommandBar bar)
		{
			if (bar == null) return;
			for (int i = 0; i < list.Count; i++)
			{
				OBDELIXCommandBarControl control = list[i];
				object found = null;
				try
				{
					if (control._ControlType == null)
						found = bar.FindControl(Type.Missing, control._Id, Type.Missing, Type.Missing, true);
					else
						found = bar.FindControl(Type.Missing, Type.Missing, control._ControlTag, Type.Missing, true);
				}
				catch { }
				if (found != null)
				{
					control.AddinModule = addinModule;
					control.ControlObj = found;
				}
				if (control is OBDELIXCommandBarPopup && control.IsConnected)
				{
					ICommandBarPopup popup = control.ControlObj as ICommandBarPopup;
					ReconnectControls((control as OBDELIXCommandBarPopup).Controls, popup.CommandBar);
				}
			}
		}

		/// <summary>
		/// Binds a bar the add-in connected itself (CommandBarObj) to the module and to the
		/// controls already in it.
		/// </summary>
		public void UpdateCommandBarObj(OBDELIXAddinModule module)
		{
			addinModule = module;
			if (_IsConnected)
			{
				commandBarName = commandBarObj.Name;
				ReconnectControls();
			}
		}

		#endregion
	}
}
