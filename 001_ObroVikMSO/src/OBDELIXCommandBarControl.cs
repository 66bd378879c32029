/*
 * Holds a command bar control's settings and mirrors them onto the host's control. Until Connect
 * gets a host object, the properties read and write local fields; once connected, most getters
 * read the host through late-bound reflection, falling back to the local field when the read
 * fails, and setters write both the field and the host. The owning collection sets owner, through
 * which GetCommandBar climbs popups to the bar and Dispose leaves the collection. SetProperties
 * tags the host control with ControlTag; UpdateProperties then uses a per-user registry record to
 * decide whether to overwrite the host's values, and records permanent controls for later
 * sessions.
 */
using System;
using System.ComponentModel;
using System.Reflection;
using Microsoft.Win32;

namespace ObroVik.MSO
{
	/// <summary>
	/// A control of a command bar. An Id above 1 names a built-in Office control; 1 means a
	/// custom control of the type GetSupportedTypeControl gives. Its properties are kept here and
	/// pushed to the host's control once the module has added it (ControlObj); while connected, a
	/// property reads the host's value. The host control carries ControlTag as its Tag, which is how
	/// the module and the button's Click find it again.
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(false), Designer(typeof(OBDELIXCommandBarControlDesigner))]
	public class OBDELIXCommandBarControl : Component
	{
		/// <summary>
		/// Set by UpdateControlObj and by the bar's ReconnectControls; this file only stores it.
		/// </summary>
		private OBDELIXAddinModule addinModule = null;
		/// <summary>
		/// Typed through the control interface; it stays null when Connect gets an object that does
		/// not implement it, because the cast uses as.
		/// </summary>
		private ICommandBarControl controlObj = null;
		/// <summary>
		/// IsConnected needs this flag and a non-null controlObj together; Connect sets it and
		/// Disconnect clears it.
		/// </summary>
		protected bool isConnectedControl = false;
		/// <summary>
		/// Set by the collection's OnInsertComplete and cleared by OnRemoveComplete only while it
		/// still points at that collection, so a control inserted into a second collection keeps
		/// that second one after removal from the first.
		/// </summary>
		internal OBDELIXBaseControlCollection owner = null;

		/// <summary>
		/// BuiltIn is true for any value above 1, and UpdateProperties pushes caption and texts
		/// only when it is exactly 1; a value below 1 is neither built-in nor given those texts.
		/// </summary>
		private int id = 1;
		/// <summary>
		/// A new GUID string per instance, so tags differ unless one is set by hand; it becomes the
		/// host control's Tag and names the subkey under regKey\Controls.
		/// </summary>
		private string controlTag = Guid.NewGuid().ToString();
		private string caption = String.Empty;
		private bool beginGroup = false;
		private string descriptionText = String.Empty;
		private bool enabled = true;
		private int helpContextID = 0;
		private string helpFile = String.Empty;
		private string onAction = String.Empty;
		private object oleUsage = MsoControlOLEUsage.msoControlOLEUsageNeither;
		private string parameter = String.Empty;
		private int priority = 0;
		private string tooltipText = String.Empty;
		private bool visible = true;
		private bool temporary = false;
		private int before = 0;
		private int beforeID = 0;
		private int afterID = 0;
		/// <summary>
		/// Add-in data kept only in this object; separate from the host control's Tag, which
		/// carries controlTag.
		/// </summary>
		private object tag = null;
		private int updateCounter = 0;

		public OBDELIXCommandBarControl() {}

		public OBDELIXCommandBarControl(IContainer container)
		{
			container.Add(this);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// Releases the host control first, then leaves the owning collection; Remove there
				// clears owner through OnRemoveComplete.
				Disconnect();
				if (owner != null)
					owner.Remove(this);
			}
			base.Dispose(disposing);
		}

		#region Host access

		/// <summary>
		/// Any failure, including a null controlObj (GetType then throws), returns defaultValue,
		/// which every caller here passes as the matching local field.
		/// </summary>
		private object GetHostValue(string name, object defaultValue)
		{
			try
			{
				return controlObj.GetType().InvokeMember(name, BindingFlags.GetProperty, null, controlObj, null);
			}
			catch { return defaultValue; }
		}

		/// <summary>
		/// Writes only while connected and ignores host errors, so the local field set just before
		/// stays what the control remembers.
		/// </summary>
		private void SetHostValue(string name, object value)
		{
			if (IsConnected)
				try
				{
					controlObj.GetType().InvokeMember(name, BindingFlags.SetProperty, null, controlObj, new object[] { value });
				}
				catch { }
		}

		#endregion

		#region Properties

		[DefaultValue(1), Description("Returns or sets the ID of a built-in control; 1 means a custom control.")]
		public int Id
		{
			get { return id; }
			set { id = value; }
		}

		internal int _Id
		{
			get { return id; }
		}

		[Description("A unique string the control is found by in the host.")]
		public string ControlTag
		{
			get { return controlTag; }
			set { controlTag = value; UpdateOfficeTag(); }
		}

		internal string _ControlTag
		{
			get { return controlTag; }
		}

		/// <summary>The Office control type of this component; null for a built-in control by Id.</summary>
		internal object _ControlType
		{
			// Null in this class; subclasses return their Office type, and the bar's
			// ReconnectControls searches by tag instead of by Id when it is not null.
			get { return GetSupportedTypeControl(); }
		}

		[DefaultValue(""), Description("Returns or sets the caption text for the control.")]
		public virtual string Caption
		{
			get { return IsConnected ? Convert.ToString(GetHostValue("Caption", caption)) : caption; }
			set { caption = value; SetHostValue("Caption", value); }
		}

		/// <summary>
		/// Returns the stored caption even while connected, where Caption asks the host; the other
		/// underscore accessors work the same way.
		/// </summary>
		internal string _Caption
		{
			get { return caption; }
		}

		[DefaultValue(false), Description("Returns or sets whether the control starts a group.")]
		public bool BeginGroup
		{
			get { return IsConnected ? Convert.ToBoolean(GetHostValue("BeginGroup", beginGroup)) : beginGroup; }
			set { beginGroup = value; SetHostValue("BeginGroup", value); }
		}

		internal bool _BeginGroup
		{
			get { return beginGroup; }
		}

		[DefaultValue(""), Description("Returns or sets the description of the control.")]
		public string DescriptionText
		{
			get { return IsConnected ? Convert.ToString(GetHostValue("DescriptionText", descriptionText)) : descriptionText; }
			set { descriptionText = value; SetHostValue("DescriptionText", value); }
		}

		internal string _DescriptionText
		{
			get { return descriptionText; }
		}

		[DefaultValue(true), Description("Returns or sets whether the control is enabled.")]
		public bool Enabled
		{
			get { return IsConnected ? Convert.ToBoolean(GetHostValue("Enabled", enabled)) : enabled; }
			set { enabled = value; SetHostValue("Enabled", value); }
		}

		[DefaultValue(0), Description("Returns or sets the help context ID of the control.")]
		public virtual int HelpContextID
		{
			// The host property is named HelpContextId, with a lower-case d.
			get { return IsConnected ? Convert.ToInt32(GetHostValue("HelpContextId", helpContextID)) : helpContextID; }
			set { helpContextID = value; SetHostValue("HelpContextId", value); }
		}

		internal int _HelpContextID
		{
			get { return helpContextID; }
		}

		[DefaultValue(""), Description("Returns or sets the help file of the control.")]
		public virtual string HelpFile
		{
			get { return IsConnected ? Convert.ToString(GetHostValue("HelpFile", helpFile)) : helpFile; }
			set { helpFile = value; SetHostValue("HelpFile", value); }
		}

		internal string _HelpFile
		{
			get { return helpFile; }
		}

		[Description("Returns or sets the OLE client and server roles of the control.")]
		public virtual object OLEUsage
		{
			// Returns the host's value without conversion, since the field is held as an object.
			get { return IsConnected ? GetHostValue("OLEUsage", oleUsage) : oleUsage; }
			set { oleUsage = value; SetHostValue("OLEUsage", value); }
		}

		[DefaultValue(""), Description("Returns or sets the macro the host runs for the control.")]
		public virtual string OnAction
		{
			// Read straight through the interface rather than GetHostValue, so an error from the
			// host propagates here; Visible reads the same way.
			get { return IsConnected ? controlObj.OnAction : onAction; }
			set
			{
				onAction = value;
				if (IsConnected)
					try { controlObj.OnAction = value; } catch { }
			}
		}

		[DefaultValue(""), Description("Returns or sets a string the add-in keeps with the control.")]
		public string Parameter
		{
			get { return IsConnected ? Convert.ToString(GetHostValue("Parameter", parameter)) : parameter; }
			set { parameter = value; SetHostValue("Parameter", value); }
		}

		internal string _Parameter
		{
			get { return parameter; }
		}

		[DefaultValue(0), Description("Returns or sets the priority of the control.")]
		public int Priority
		{
			get { return IsConnected ? Convert.ToInt32(GetHostValue("Priority", priority)) : priority; }
			set { priority = value; SetHostValue("Priority", value); }
		}

		internal int _Priority
		{
			get { return priority; }
		}

		[DefaultValue(""), Description("Returns or sets the tooltip of the control.")]
		public virtual string TooltipText
		{
			get { return IsConnected ? Convert.ToString(GetHostValue("TooltipText", tooltipText)) : tooltipText; }
			set { tooltipText = value; SetHostValue("TooltipText", value); }
		}

		internal string _TooltipText
		{
			get { return tooltipText; }
		}

		[DefaultValue(true), Description("Returns or sets whether the control is visible.")]
		public bool Visible
		{
			get { return IsConnected ? controlObj.Visible : visible; }
			set
			{
				visible = value;
				if (IsConnected)
					try { controlObj.Visible = value; } catch { }
			}
		}

		internal bool _Visible
		{
			get { return visible; }
		}

		[Browsable(false)]
		public virtual bool BuiltIn
		{
			// Comes from Id alone, not from the host; Id 3 gives true, Id 1 gives false.
			get { return id > 1; }
		}

		[DefaultValue(false), Description("Returns or sets whether the host deletes the control when it closes.")]
		public bool Temporary
		{
			// A temporary control counts as not permanent in UpdateProperties: its properties are
			// pushed every time and no registry record is written.
			get { return temporary; }
			set { temporary = value; }
		}

		[DefaultValue(0), Description("The 1-based position of the control in its bar; 0 appends it.")]
		public int Before
		{
			get { return before; }
			set { before = value; }
		}

		[DefaultValue(0), Description("The Id of the built-in control this control is placed before.")]
		public int BeforeID
		{
			get { return beforeID; }
			set { beforeID = value; }
		}

		[DefaultValue(0), Description("The Id of the built-in control this control is placed after.")]
		public int AfterID
		{
			get { return afterID; }
			set { afterID = value; }
		}

		[DefaultValue(null), Description("Any object the add-in keeps with the control.")]
		public object Tag
		{
			get { return tag; }
			set { tag = value; }
		}

		[Browsable(false), DefaultValue(0)]
		public int UpdateCounter
		{
			get { return updateCounter; }
			set { updateCounter = value; }
		}

		[Browsable(false), DefaultValue(null)]
		public virtual object ControlObj
		{
			get { return controlObj; }
			set { Connect(value); }
		}

		[Browsable(false)]
		public bool IsConnected
		{
			// Holding a controlObj is not enough; the flag must also be set.
			get { return isConnectedControl && controlObj != null; }
		}

		internal bool _IsConnected
		{
			get { return IsConnected; }
		}

		internal virtual OBDELIXAddinModule AddinModule
		{
			get { return addinModule; }
			set { addinModule = value; }
		}

		/// <summary>
		/// Each of these casts returns null when the control is not of that kind.
		/// </summary>
		internal OBDELIXCommandBarButton AsButton
		{
			get { return this as OBDELIXCommandBarButton; }
		}

		internal OBDELIXCommandBarPopup AsPopup
		{
			get { return this as OBDELIXCommandBarPopup; }
		}

		internal OBDELIXCommandBarAdvancedControl AsAdvancedControl
		{
			get { return this as OBDELIXCommandBarAdvancedControl; }
		}

		#endregion

		#region Methods

		/// <summary>The command bar that holds this control, through any popups.</summary>
		public OBDELIXCommandBar GetCommandBar()
		{
			// With no owner the control is in no collection and the result is null; for a button
			// in a popup on a bar, the popup's GetCommandBar is called and returns the bar.
			object o = owner != null ? owner.Owner : null;
			if (o is OBDELIXCommandBarControl)
				return (o as OBDELIXCommandBarControl).GetCommandBar();
			// An owner of any other type also yields null.
			return o as OBDELIXCommandBar;
		}

		protected virtual void Connect(object control)
		{
			// Passing the object already held keeps it without releasing it; a different object
			// first releases the old one.
			if (controlObj != null && !Object.ReferenceEquals(controlObj, control))
				Disconnect();
			// An object without the interface leaves the control disconnected, with controlObj
			// null and the flag false.
			controlObj = control as ICommandBarControl;
			isConnectedControl = controlObj != null;
		}

		protected virtual void Disconnect()
		{
			// Called by Dispose and by Connect; a second call finds controlObj null and only
			// clears the flag.
			if (controlObj != null)
				Globals.ReleaseComObject(controlObj);
			controlObj = null;
			isConnectedControl = false;
		}

		protected virtual OBDELIXBaseControlCollection GetSubCollection()
		{
			return null;
		}

		protected virtual object GetSupportedTypeControl()
		{
			return null;
		}

		/// <summary>Marks the host control with ControlTag.</summary>
		internal void UpdateOfficeTag()
		{
			// Does nothing when not connected and swallows host errors; the ControlTag setter
			// calls this, so a new tag reaches a connected host control at once.
			if (IsConnected)
				try
				{
					if (controlObj.Tag != controlTag)
						controlObj.Tag = controlTag;
				}
				catch { }
		}

		/// <summary>
		/// Pushes the stored properties to the host control when it is new to the add-in (no record
		/// under regKey\Controls), when the control is temporary or when forceUpdate is set; a
		/// control the host kept from an earlier session keeps what the user made of it. A
		/// permanent control is then recorded with its Id and its bar's name, so that a later start finds it
		/// (and the module's debris scan removes it once no component claims it). Returns whether
		/// the properties were pushed.
		/// </summary>
		protected virtual bool UpdateProperties(string regKey, bool forceUpdate)
		{
			// Not connected: nothing is pushed, no record is written, and the result is false.
			if (!IsConnected) return false;
			OBDELIXCommandBar bar = GetCommandBar();
			// Stays true when no lookup happens, so only a permanent control with a registry key
			// can count as new.
			bool recorded = true;
			// A control on a temporary bar counts as temporary even when its own flag is false;
			// with no bar found it follows its own flag.
			bool permanent = !temporary && (bar == null || !bar.Temporary);
			// Only checks whether the record key exists.
			if (permanent && regKey != String.Empty)
				using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.OpenKey(regKey + "\\Controls\\" + controlTag, false))
					recorded = key.CurrentKey != null;
			// A permanent custom control already recorded, without forceUpdate, gives false and
			// keeps the host's values; the same control with no record gives true; a temporary
			// control or one with Id above 1 always gives true.
			bool update = forceUpdate || !recorded || !permanent || id > 1;
			if (update)
			{
				// Captions and texts go only to custom controls; built-in ones keep Office's own
				// but still get Enabled and Visible.
				if (id == 1)
				{
					Caption = caption;
					BeginGroup = beginGroup;
					// Empty strings and zeros are skipped, so the host keeps its own value for
					// those; Caption and BeginGroup are always written.
					if (descriptionText != String.Empty) DescriptionText = descriptionText;
					if (helpFile != String.Empty) HelpFile = helpFile;
					if (helpContextID != 0) HelpContextID = helpContextID;
					if (parameter != String.Empty) Parameter = parameter;
					if (priority != 0) Priority = priority;
					if (tooltipText != String.Empty) TooltipText = tooltipText;
					if (onAction != String.Empty) OnAction = onAction;
				}
				Enabled = enabled;
				Visible = visible;
			}
			// Written whether or not the push happened, so the record exists for the next start's
			// lookup; CommandBarName is left out when the control has no bar.
			if (permanent && regKey != String.Empty)
				using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.CreateKey(regKey + "\\Controls\\" + controlTag))
					if (key.CurrentKey != null)
					{
						key.CurrentKey.SetValue("Id", id);
						if (bar != null)
							key.CurrentKey.SetValue("CommandBarName", bar.CommandBarName);
					}
			// Tells a derived class whether the host received the stored values.
			return update;
		}

		internal void SetProperties(string regKey, bool forceUpdate)
		{
			// Tags first, so the host control carries ControlTag even when UpdateProperties pushes
			// nothing.
			UpdateOfficeTag();
			UpdateProperties(regKey, forceUpdate);
		}

		/// <summary>
		/// Binds the control to the module and, once connected, pushes its properties again.
		/// </summary>
		public virtual void UpdateControlObj(OBDELIXAddinModule addinModule)
		{
			// A null module keeps the one already set.
			if (addinModule != null)
				this.AddinModule = addinModule;
			UpdateOfficeTag();
			// An empty key means no registry lookup or record, and forceUpdate makes the push
			// happen.
			if (IsConnected)
				UpdateProperties(String.Empty, true);
		}

		#endregion
	}
}
