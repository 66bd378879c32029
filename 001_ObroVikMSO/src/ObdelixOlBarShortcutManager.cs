/*
 * Attaches a set of shortcut groups to the host's shortcut pane and removes them again. Connect
 * takes the Groups COM object from the first pane of the given explorer that Item returns. Install
 * then finds or adds a COM group for each local group by caption, attaches it, pushes cached
 * settings and installs its shortcuts. The uninstall methods act only when the add-in module
 * reports the user-closed disconnect mode, and they locate each COM object again by name before
 * removing it.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Runtime.InteropServices;
using System.Reflection;
using System.Drawing;
using System.Drawing.Design;

namespace ObroVik.MSO
{
	#region OBDELIXOlBarShortcutManager
	/// <summary>
	/// The OBDELIXOlBarShortcutManager component enables you to add one or more OBDELIXOlBarGroup objects (shortcut groups configured by OBDELIXOlBarShortcut objects) to the Outlook bar (shortcut pane) beginning with Outlook 2000 version.
	/// </summary>
	[ComVisible(false)]
    [DesignerAttribute(typeof(ObroVik.MSO.OBDELIXShortcutsDesigner))]
	[DesignTimeVisible(true)]
	[ToolboxItem(false)]
	[ToolboxBitmap(typeof(OBDELIXOlBarShortcutManager), "OlShortcutManager.bmp")]
	public sealed class OBDELIXOlBarShortcutManager : Component
	{
		#region Fields
		private bool disposed = false;
		private OBDELIXOlBarGroupCollection groups = null;
		private OBDELIXAddinModule addinModule = null;
		/// <summary>
		/// COM Groups object owned here: replaced by Connect and released by Uninstall and Dispose.
		/// </summary>
		private object outlookGroups = null;//outlookGroups
		#endregion

		#region Constructors
		/// <summary>
		/// Constructor (pass a container)
		/// </summary>
		public OBDELIXOlBarShortcutManager(System.ComponentModel.IContainer container)
		{
			container.Add(this);
			InitializeComponent();
		}

		/// <summary>
		/// Constructor (to be used in the code)
		/// </summary>
		public OBDELIXOlBarShortcutManager()
		{
			InitializeComponent();
		}
		#endregion

		/// <summary>
		/// Releases the unmanaged resources used by this component and optionally releases the managed resources.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && !disposed)
			{
				disposed = true;
				groups.Dispose();
				if (outlookGroups != null)
					Globals.ReleaseComObject(outlookGroups);
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			groups = new OBDELIXOlBarGroupCollection(this);
		}

		#region Properties
		/// <summary>
		/// Returns the OBDELIXOlBarGroupCollection collection that contains all the OBDELIXOlBarGroup objects.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Browsable(true)]
		public OBDELIXOlBarGroupCollection Groups
		{
			get {return groups;}
		}

		/// <summary>
		/// Specifies the Outlook's Groups object.
		/// </summary>
		[Browsable(false)]
		public object OutlookGroupsObj
		{
			get {return outlookGroups;}
		}

		/// <summary>
		/// Specifies whether object is connected to Outlook's Groups object.
		/// </summary>
		[Browsable(false)]
		public bool IsConnected
		{
			get
			{
				// Probing Class tests whether the COM object still responds. A failed probe
				// returns false but leaves outlookGroups in place.
				if (outlookGroups != null)
				{
					try
					{
						Convert.ToInt32((outlookGroups.GetType()).InvokeMember("Class", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, outlookGroups, null));
						return true;
					}
					catch {}
				}
				return false;
			}
		}

		/// <summary>
		/// Connect and Install report errors through DoError on this module, and the uninstall
		/// methods read its DisconnectMode.
		/// </summary>
		internal OBDELIXAddinModule AddinModule
		{
			get { return addinModule;}
			set { addinModule = value;}
		}
		#endregion

		#region Methods
		/// <summary>
		/// Returns the Groups collection of the first pane whose 1-based Item call does not throw.
		/// It returns null when the explorer is null or no pane is returned. The pane, its Contents
		/// and Panes are released, and the returned Groups object belongs to the caller.
		/// </summary>
		private object GetGroups(object explorer)
		{
			object panes = null;
			object pane = null;
			object contents = null;
			object[] index = new object[1];
			try
			{
				if (explorer != null)
				{
					panes = explorer.GetType().InvokeMember("Panes", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, explorer, null);
                    Int32 iCount;
                    iCount = Convert.ToInt32((panes.GetType()).InvokeMember("Count", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, panes, null));
                    for (int i = 1; i <= iCount; i++)
					{
						index[0] = i;
						try
						{
							pane = panes.GetType().InvokeMember("Item", BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, panes, index);
						}
						catch {};

						if (pane != null)
							break;
					};

					if (pane != null)
						try
						{
							contents = pane.GetType().InvokeMember("Contents", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, pane, null);
							return contents.GetType().InvokeMember("Groups", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, contents, null);
						}
						finally
						{
							Globals.ReleaseComObject(pane);
							if (contents != null)
								Globals.ReleaseComObject(contents);
						}
				}
			}
			finally
			{
				if (panes != null)
					Globals.ReleaseComObject(panes);
			}			
			return null;
		}

		/// <summary>
		/// The held Groups object is released before the new one is fetched, so reconnecting keeps
		/// only one. Returns true only when a Groups object was obtained; exceptions go to DoError
		/// and give false.
		/// </summary>
		internal bool Connect(object activeExplorer)
		{
			try
			{
				if (outlookGroups != null)
				{
					Globals.ReleaseComObject(outlookGroups);
					outlookGroups = null;
				}
				outlookGroups = GetGroups(activeExplorer);
				return (outlookGroups != null);
			}
			catch (Exception ex) 
			{ 
				addinModule.DoError(this, ex); 
			}			
			return false;
		}

		/// <summary>
		/// Needs a prior successful Connect. Item(caption) is tried first, and a thrown not-found
		/// falls back to Add(caption), so an existing group of that name is reused. One try wraps
		/// the whole loop, so an error stops the remaining groups.
		/// </summary>
		internal void Install()
		{
			if (groups.Count == 0)
				return;
			if (outlookGroups == null)
				return;
			try
			{
				object group;
                for (int i = 0; i < groups.Count; i++)
				{
					group = null;
					try
					{
						group = outlookGroups.GetType().InvokeMember("Item", BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, outlookGroups, new object[] {groups[i].Caption});
					}
					catch{};

					if (group == null)
						group = outlookGroups.GetType().InvokeMember("Add", BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, outlookGroups, new object[] {groups[i].Caption, Type.Missing});
					// GroupObj must be assigned first, because SetProperties and InstallShortcuts
					// both do nothing without a connected COM group.
					groups[i].GroupObj = group;
					groups[i].SetProperties();
					groups[i].InstallShortcuts();
				};
			}
			catch (Exception ex) 
			{ 
				addinModule.DoError(this, ex); 
			}
		}

		/// <summary>
		/// Scans the group's COM Shortcuts from index 1 for a matching Name. On a match, index
		/// receives that position for a later Remove, and the object is returned for the caller to
		/// own. Non-matching items and the collection are released.
		/// </summary>
		private object GetShortcut(OBDELIXOlBarGroup group, string shortcutName, ref int index)
		{
			object result = null;
			object shortcuts = null;
			object shortcut = null;
			object[] n = new object[1];
			try
			{
				shortcuts = group.GroupObj.GetType().InvokeMember("Shortcuts", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, group.GroupObj, null);

                Int32 iCount = Convert.ToInt32((shortcuts.GetType()).InvokeMember("Count", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, shortcuts, null));
                for (int i = 1; i <= iCount; i++)
				{
					n[0] = i;
					try
					{
						shortcut = shortcuts.GetType().InvokeMember("Item", BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, shortcuts, n);
						String iName = Convert.ToString((shortcut.GetType()).InvokeMember("Name", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, shortcut, null));
						if (Globals.CompareOBDELIXStrings(iName, shortcutName)) 
						{
							index = i;
							result = shortcut;
							break;
						}
					}
					finally
					{
						if (shortcut != null && result == null)
							Globals.ReleaseComObject(shortcut);
					}
				}
			}
			finally
			{
				if (shortcuts != null)
					Globals.ReleaseComObject(shortcuts);
			}			
			return result;
		}

		/// <summary>
		/// The owning group and then the shortcut are looked up again by caption. Because index is
		/// shared, after GetShortcut it holds the shortcut's position: for example, group 2 and
		/// shortcut 3 give Remove(3).
		/// </summary>
		internal void UninstallShortcut(OBDELIXOlBarShortcut shortcut)
		{
			if (addinModule != null)
			{
                if (addinModule.DisconnectMode == OBDELIXDisconnectMode.obdelix_dm_UserClosed)
                {
                    if (outlookGroups == null)
                        return;
                    int index = -1;
                    OBDELIXOlBarGroup group = shortcut.Collection.Owner;
                    group.GroupObj = GetGroup(group.Caption, ref index);
                    if (group.GroupObj != null)
                    {
                        shortcut.ShortcutObj = GetShortcut(group, shortcut.Caption, ref index);
                        if (shortcut.ShortcutObj != null)
                        {
                            object shortcuts = null;
                            try
                            {
                                shortcuts = group.GroupObj.GetType().InvokeMember("Shortcuts", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, group.GroupObj, null);
                                shortcuts.GetType().InvokeMember("Remove", BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, shortcuts, new object[1] { index });
                            }
                            finally
                            {
                                // Clearing ShortcutObj releases the COM shortcut through its
                                // Connect, even when Remove throws.
                                shortcut.ShortcutObj = null;
                                if (shortcuts != null)
                                    Globals.ReleaseComObject(shortcuts);
                            }
                        }
                    }
                }
            }
		}

		/// <summary>
		/// Callers ensure outlookGroups is set. Returns the first COM group whose Name matches and
		/// sets index to its 1-based position; non-matching groups are released.
		/// </summary>
		private object GetGroup(string groupName, ref int index)
		{
			object result = null;
			object group = null;
			object[] n = new object[1];
            Int32 iCount = Convert.ToInt32((outlookGroups.GetType()).InvokeMember("Count", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, outlookGroups, null));
            for (int i = 1; i <= iCount; i++)
			{
				n[0] = i;
				try
				{
					group = outlookGroups.GetType().InvokeMember("Item", BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, outlookGroups, n);
					String shortname = Convert.ToString((group.GetType()).InvokeMember("Name", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, group, null));
					if (Globals.CompareOBDELIXStrings(shortname, groupName))
					{
						index = i;
						result = group;
						break;
					}
				}
				finally
				{
					if (group != null && result == null)
						Globals.ReleaseComObject(group);
				}
			}
			return result;
		}

		internal void UninstallGroup(OBDELIXOlBarGroup group)
		{
			if (addinModule != null)
			{
                if (addinModule.DisconnectMode == OBDELIXDisconnectMode.obdelix_dm_UserClosed)
                {
                    if (outlookGroups == null)
                        return;
                    int index = -1;
                    group.GroupObj = GetGroup(group.Caption, ref index);
                    if (group.GroupObj != null)
                    {
                        try
                        {
                            // Shortcuts are removed before the group. UninstallShortcut uses its
                            // own index, so this method's index still holds the group's position
                            // for the Remove below.
                            for (int i = 0; i < group.Shortcuts.Count; i++)
                                UninstallShortcut(group.Shortcuts[i]);
                            outlookGroups.GetType().InvokeMember("Remove", BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, outlookGroups, new object[1] { index });
                        }
                        finally
                        {
                            // Clearing GroupObj releases the COM group even when a removal throws.
                            group.GroupObj = null;
                        }
                    }
                }
            }
		}

		/// <summary>
		/// Does nothing without groups, a Groups object or an add-in module. The finally block
		/// releases and clears outlookGroups even when a removal throws, so a later Connect starts
		/// fresh.
		/// </summary>
		internal void Uninstall()
		{
			if (groups.Count == 0)
				return;
			if (outlookGroups == null)
				return;
			if (addinModule != null)
			{
				try
				{
                    for (int i = 0; i < groups.Count; i++)
						UninstallGroup(groups[i]);
				}
				finally
				{
					if (outlookGroups != null)
					{
						Globals.ReleaseComObject(outlookGroups);
						outlookGroups = null;
					}
				}
			}
		}
		#endregion
	}
	#endregion
}
