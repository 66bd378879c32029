/*
 * Holds one keyboard shortcut's settings for the designer and raises Action when the add-in module
 * calls DoAction. The module must set AddinModule before DoAction runs, because a handler's
 * exception is reported through it. The inUse flag blocks re-entry, so a handler that sets off the
 * same shortcut again does not run it a second time.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;

namespace ObroVik.MSO
{
	/// <summary>
	/// A keyboard shortcut the add-in handles in the hosts of SupportedApps (with the module's
	/// HandleShortcuts on): the key combination ShortcutText raises Action.
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(true), Designer(typeof(OBDELIXShortcutsDesigner))]
	public class OBDELIXKeyboardShortcut : Component
	{
		private OBDELIXAddinModule addinModule = null;
		private string shortcutText = String.Empty;
		private bool enabled = true;
		private OBDELIXOfficeHostApp supportedApps = OBDELIXOfficeHostApp.ohaUnknown;
		private bool inUse = false;

		public OBDELIXKeyboardShortcut() {}

		public OBDELIXKeyboardShortcut(IContainer container)
		{
			container.Add(this);
		}

		[Description("Occurs when the user presses the shortcut.")]
		public event OBDELIXClick_EventHandler Action;

		[DefaultValue(""), Editor(typeof(OBDELIXShortcutEditor), typeof(UITypeEditor)),
		Description("Returns or sets the key combination, e.g. Ctrl+Shift+S.")]
		public string ShortcutText
		{
			get { return shortcutText; }
			// Null becomes an empty string and surrounding spaces are cut, so "  Ctrl+S " is
			// stored as "Ctrl+S".
			set { shortcutText = value == null ? String.Empty : value.Trim(); }
		}

		[DefaultValue(true), Description("Returns or sets whether the shortcut is handled.")]
		public bool Enabled
		{
			get { return enabled; }
			set { enabled = value; }
		}

		[Description("Returns or sets the host applications the shortcut is handled in.")]
		[Editor(typeof(OBDELIXSupportedAppsEditor), typeof(UITypeEditor))]
		[TypeConverter(typeof(OBDELIXHostAppSetConvertor))]
		public OBDELIXOfficeHostApp SupportedApps
		{
			get { return supportedApps; }
			set { supportedApps = value; }
		}

		internal OBDELIXAddinModule AddinModule
		{
			get { return addinModule; }
			set { addinModule = value; }
		}

		internal void DoAction()
		{
			if (Action != null && !inUse)
			{
				inUse = true;
				// The outer finally clears inUse even when DoError throws, so one failure does not
				// block the shortcut for good.
				try
				{
					try { Action(this); }
					catch (Exception e) { addinModule.DoError(this, OBDELIXExternalException.Wrap(e)); }
				}
				finally { inUse = false; }
			}
		}
	}
}
