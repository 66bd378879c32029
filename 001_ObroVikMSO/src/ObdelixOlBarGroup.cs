/*
 * Wraps one shortcut-pane group, caching a caption, a view type and a collection of
 * OBDELIXOlBarShortcut items until a COM group object is attached through GroupObj. Once it is
 * attached, Caption, ViewType, Class and Session read the live COM object through late-bound
 * reflection calls, and the setters write to it as well as to the cached fields. The owning
 * manager assigns GroupObj, then calls SetProperties to push the cached values, then
 * InstallShortcuts to find or create each COM shortcut. A shortcut target given as a string is
 * resolved as a backslash-separated folder path by AddShortcut and ScanNestedFolders.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Runtime.InteropServices;
using System.Reflection;
using System.Drawing.Design;

namespace ObroVik.MSO
{
	#region OBDELIXOlBarGroup
	/// <summary>
	/// OBDELIXOlBarGroup represents an Outlook Bar shortcut group.
	/// </summary>
	[ComVisible(false)]
	[DesignTimeVisible(false)]
	[ToolboxItem(false)]
	public sealed class OBDELIXOlBarGroup : Component
	{
		#region Fields
		/// <summary>
		/// Created in InitializeComponent by both constructors with this group as owner, so Dispose
		/// and InstallShortcuts can rely on it being set.
		/// </summary>
		private OBDELIXOlBarShortcutCollection shortcuts;
		private bool disposed = false;
		/// <summary>
		/// Set by Connect when a non-null COM object is attached and cleared when that object is
		/// replaced or found dead; it is read only through IsConnected, which re-checks it.
		/// </summary>
		private bool isConnectedGroup = false;
		/// <summary>
		/// Cached values used while unconnected and replayed to the COM group by SetProperties.
		/// </summary>
		private String caption = String.Empty;
		private OBDELIXOlBarShortcutViewType viewType = OBDELIXOlBarShortcutViewType.obdelixOlSmallIcon;
		private OBDELIXOlBarGroupCollection collection = null;
		/// <summary>
		/// Late-bound COM group owned by this instance: Connect releases the previous one before
		/// replacing it, and Dispose releases it.
		/// </summary>
		private object outlookGroup = null;
		#endregion

		#region Constructors
		/// <summary>
		/// Constructor (pass a container)
		/// </summary>
		public OBDELIXOlBarGroup(System.ComponentModel.IContainer container)
		{
			container.Add(this);
			InitializeComponent();
		}

		/// <summary>
		/// Constructor (to be used in the code)
		/// </summary>
		public OBDELIXOlBarGroup()
		{
			InitializeComponent();
		}
		#endregion
		/// <summary>
		/// Releases the unmanaged resources used by this component and optionally releases the managed resources.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// The flag makes a repeated Dispose harmless, so shortcuts, collection membership
				// and the COM object are each released once.
				if (!disposed)
				{
					disposed = true;
					shortcuts.Dispose();

					if (collection != null)
						collection.Remove(this);

					if (outlookGroup != null)
						Globals.ReleaseComObject(outlookGroup);
				}
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			shortcuts = new OBDELIXOlBarShortcutCollection(this);
		}

		#region Properties
		/// <summary>
		/// In Outlook 2000 - 2002, returns or sets the display name of the group of shortcuts. In Outlook 2003 - 2007, returns or sets the name of the group. 
		/// </summary>
		[DefaultValue("")]
		[Browsable(true)]
		[Description("Returns or sets the display name of the group of shortcuts. ")]
		public String Caption
		{
			// When connected, the live COM Name wins over the cache. Evaluating IsConnected can
			// itself drop a dead COM object, in which case the cached caption is returned.
			get { return (IsConnected) ? Convert.ToString((outlookGroup.GetType()).InvokeMember("Name", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, outlookGroup, null)) : caption; }
			set
			{
				try
				{
					// Null or empty values are ignored, so an assignment never clears the name. A
					// COM failure on write is swallowed after the cache has already been updated.
					if (value != String.Empty && value != null)
					{
						caption = value;
						if (this.IsConnected)
							outlookGroup.GetType().InvokeMember("Name", BindingFlags.SetProperty | BindingFlags.Public | BindingFlags.Instance, null, outlookGroup, new object[1] { value });
					}
				}
				catch {}
			}
		}

		/// <summary>
		/// Returns the OBDELIXOlBarShortcutCollection collection of shortcuts contained within the group.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Browsable(true)]
		[Description("Returns the OBDELIXOlBarShortcutCollection collection of shortcuts contained within the group.")]
		public OBDELIXOlBarShortcutCollection Shortcuts
		{
			get { return shortcuts; }
		}

		/// <summary>
		/// In Outlook 2000-2002, returns or sets the icon view displayed by the group. In Outlook 2003-2007, does not have any effect on the icons displayed in the Shortcuts pane (Outlook Bar). 
		/// </summary>
		[DefaultValue(OBDELIXOlBarShortcutViewType.obdelixOlSmallIcon)]
		[Browsable(true)]
		[Description("In Outlook 2000-2002, returns or sets the icon view displayed by the group. In Outlook 2003-2007, does not have any effect on the icons displayed in the Shortcuts pane (Outlook Bar). ")]
		private OBDELIXOlBarShortcutViewType ViewType
		{
			get 
			{ 
				// The getter has no catch, so a failing COM read propagates to the caller; the COM
				// value is cast straight to the enum.
				return (IsConnected) ? (OBDELIXOlBarShortcutViewType)outlookGroup.GetType().InvokeMember("ViewType", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, outlookGroup, null) : viewType; 
			}
			set
			{
				try 
				{
					viewType = value;
					if (this.IsConnected)
						outlookGroup.GetType().InvokeMember("ViewType", BindingFlags.SetProperty | BindingFlags.Public | BindingFlags.Instance, null, outlookGroup, new object[1] { value });
				}
				catch {}
			}
		}

		/// <summary>
		/// Returns a constant indicating the object's class.
		/// </summary>
		[Browsable(false)]
		[Description("Returns a constant indicating the object's class.")]
		public Int32 Class
		{
			get { return (IsConnected) ? Convert.ToInt32((outlookGroup.GetType()).InvokeMember("Class", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, outlookGroup, null)) : 0; }
		}

		/// <summary>
		/// Returns the NameSpace object (a COM object) for the current session. If not connected, returns null (Nothing in VB).
		/// </summary>
		[Browsable(false)]
		[Description("Returns the NameSpace object (a COM object) for the current session. If not connected, returns null (Nothing in VB).")]
		public object Session
		{
			get { return (IsConnected) ? (outlookGroup.GetType()).InvokeMember("Session", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, outlookGroup, null) : null; }
		}

		/// <summary>
		/// Returns the OBDELIXOlBarGroupCollection collection that contains the OBDELIXOlBarGroup object.
		/// </summary>
		[Browsable(false)]
		public OBDELIXOlBarGroupCollection Collection
		{
			get { return collection; }
		}

		/// <summary>
		/// Specifies whether object is connected to Outlook's group object.
		/// </summary>
		[Browsable(false)]
		public bool IsConnected
		{
			get
			{
				// Reading Name tests whether the COM object still responds. If it throws,
				// assigning null to GroupObj runs Connect, which releases the stale object and
				// clears the flag, so this getter can change state.
				if (isConnectedGroup)
					try
					{
						Convert.ToString((outlookGroup.GetType()).InvokeMember("Name", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, outlookGroup, null));
					}
					catch
					{
						GroupObj = null;
					}
				return isConnectedGroup;
			}
		}

		/// <summary>
		/// Specifies Outlook's group object.
		/// </summary>
		[Browsable(false)]
		[DefaultValue(null)]
		public object GroupObj
		{
			get { return this.outlookGroup; }
			set { Connect(value); }
		}
		#endregion
		#region Methods
		internal void SetCollection(OBDELIXOlBarGroupCollection collection)
		{
			this.collection = collection;
		}

		/// <summary>
		/// Takes ownership of the passed COM object, releasing any previous one first. Passing null
		/// therefore disconnects and leaves isConnectedGroup false.
		/// </summary>
		private void Connect(object outlookGroup)
		{
			if (this.outlookGroup != null)
			{
				this.isConnectedGroup = false;
				Globals.ReleaseComObject(this.outlookGroup);
			}
			this.outlookGroup = outlookGroup;
			if (this.outlookGroup != null)
			{
                this.isConnectedGroup = true;
			}
		}

		/// <summary>
		/// Replays cached settings onto a freshly attached COM group. An empty caption is skipped,
		/// so the name the manager found or created stays. Each write fails on its own without
		/// stopping the other.
		/// </summary>
		internal void SetProperties()
		{
			if (this.IsConnected)
			{
				if (caption != String.Empty)
					try 
					{
						outlookGroup.GetType().InvokeMember("Name", BindingFlags.SetProperty | BindingFlags.Public | BindingFlags.Instance, null, outlookGroup, new object[1] { caption });
					}
					catch {}
				try 
				{
					outlookGroup.GetType().InvokeMember("ViewType", BindingFlags.SetProperty | BindingFlags.Public | BindingFlags.Instance, null, outlookGroup, new object[1] { viewType });
				}
				catch {}
			}
		}

		/// <summary>
		/// Depth-first search of a COM Folders collection for a path relative to it, using 1-based
		/// Item indexes. It always releases subFolders in its finally block, so the caller hands
		/// over ownership. Folders that do not match are released, and a match is returned for the
		/// caller to release. It returns null when Count is zero or nothing matches.
		/// </summary>
		private object ScanNestedFolders(object subFolders, string target) 
		{ 
			Int32 iCount;
			object resultFolder = null;
			object oneSubFolder;
			string folderName;
			object[] index = new object[1];
			try 
			{ 
				iCount = Convert.ToInt32((subFolders.GetType()).InvokeMember("Count", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, subFolders, null));
				if (iCount > 0)
				{ 
					for(int i = 1; i <= iCount; i++)
					{
						oneSubFolder = null;
						try
						{
							index[0] = i;
							oneSubFolder = subFolders.GetType().InvokeMember("Item", BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, subFolders, index);
						}
						catch {};
						if (oneSubFolder != null)
						{
							try 
							{ 
								folderName = Convert.ToString((oneSubFolder.GetType()).InvokeMember("Name", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, oneSubFolder, null));
								if (Globals.CompareOBDELIXStrings(folderName, target)) 
								{
									resultFolder = oneSubFolder; 
								}
								else if (Globals.IndexOfOBDELIXString(target,folderName) == 0 && target.Length > folderName.Length && target[folderName.Length] == '\\')
								{
									// Reached when the folder name is a prefix followed by a
									// backslash. For example, target Inbox\Archive\2 under folder
									// Inbox gives rest \Archive\2. A lone backslash means the path
									// ends at this folder; otherwise the backslash is dropped and
									// Archive\2 is searched among the children.
									string rest = target.Remove(0 , folderName.Length);
									if (rest == @"\")
									{
										resultFolder = oneSubFolder; 
									}
									else
									{
										try
										{
											rest = rest.Remove(0 , 1);
											object childFolders = oneSubFolder.GetType().InvokeMember("Folders", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, oneSubFolder, null);
											// The recursive call takes ownership of childFolders.
											// The parent folder is released in the finally block
											// below, because only a descendant can be the result
											// here.
											resultFolder = ScanNestedFolders(childFolders, rest);
										}
										finally
										{
											Globals.ReleaseComObject(oneSubFolder);
											oneSubFolder = null;
										}
									}
								};
								if (resultFolder != null)
									return resultFolder;
							}
							finally
							{
								// A returned match is left unreleased for the caller; everything
								// else is released here.
								if (resultFolder == null && oneSubFolder != null)
									Globals.ReleaseComObject(oneSubFolder);
							};
						}
					}; 
				}; 
			}
			finally
			{
				if (subFolders != null)
					Globals.ReleaseComObject(subFolders);
			}
			return null;
		}

		/// <summary>
		/// Returns a COM shortcut named name from the COM Shortcuts collection, reusing an existing
		/// one so that reinstalling adds no duplicate. Otherwise a string target is resolved as a
		/// folder path against the MAPI namespace's top-level folders, and a COM-object target goes
		/// straight to Add. Any other target type yields null. The caller keeps outlookShortcuts
		/// and owns the returned object.
		/// </summary>
		internal object AddShortcut(object outlookShortcuts, object targetObj, string name)
		{
			object result = null;
			try
			{
				// Item throws when no shortcut has that name, and the exception is treated as not
				// found.
				result = outlookShortcuts.GetType().InvokeMember("Item", BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, outlookShortcuts, new object[] {name});
			}
			catch{};

			if (result == null)
			{
				object mailNameSpace = null;
				object topFolders = null;
				object subFolders = null;
				object foundFolder = null;
				object[] index = new object[1];
				try
				{
					// The host application is reached through the owning collection's owner, so
					// adding a new shortcut needs the group to sit in such a collection.
					OBDELIXAddinModule obdelix = collection.Owner.AddinModule;
					if (targetObj is string)
					{
						String folderName = (String)targetObj;
						mailNameSpace = obdelix.HostApplication.GetType().InvokeMember("GetNamespace", BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, obdelix.HostApplication, new object[] {"MAPI"});
						topFolders = mailNameSpace.GetType().InvokeMember("Folders", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, mailNameSpace, null);
						int m = Convert.ToInt32((topFolders.GetType()).InvokeMember("Count", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, topFolders, null));
						// Applies the same prefix matching as ScanNestedFolders to each top-level
						// folder in turn; the first match breaks the loop.
						for(int i = 1; i <= m; i++)
						{
							object oneFolder = null;
							try
							{
								index[0] = i;
								oneFolder = topFolders.GetType().InvokeMember("Item", BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, topFolders, index);
							}
							catch {};
							if (oneFolder != null)
							{
								try 
								{
									String oneFolderName = Convert.ToString((oneFolder.GetType()).InvokeMember("Name", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, oneFolder, null));
									if (Globals.CompareOBDELIXStrings(oneFolderName, folderName)) 
									{
										foundFolder = oneFolder; 
									}
									else if (Globals.IndexOfOBDELIXString(folderName,oneFolderName) == 0 && folderName.Length > oneFolderName.Length && folderName[oneFolderName.Length] == '\\')
									{
										String restName = folderName.Remove(0 , oneFolderName.Length);
										if (restName == @"\")
										{
											foundFolder = oneFolder; 
										}
										else
										{
											try
											{
												restName = restName.Remove(0 , 1);
												subFolders = oneFolder.GetType().InvokeMember("Folders", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, oneFolder, null);
												foundFolder = ScanNestedFolders(subFolders, restName);
											}
											finally
											{
												Globals.ReleaseComObject(oneFolder);
												oneFolder = null;
											}
										}
									};
									if (foundFolder != null)
										break;
								}
								finally
								{
									if (foundFolder == null && oneFolder != null)
										Globals.ReleaseComObject(oneFolder);
								};
							}
						};
					
						if (foundFolder != null)
						{
							try
							{
								result = outlookShortcuts.GetType().InvokeMember("Add", BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, outlookShortcuts, new object[] {foundFolder, name, Type.Missing});
							}
							finally
							{
								Globals.ReleaseComObject(foundFolder);
							}
						}
						else
						{
							// When no folder matches the path, the raw string itself is passed to
							// Add as the target.
							result = outlookShortcuts.GetType().InvokeMember("Add", BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, outlookShortcuts, new object[] {targetObj, name, Type.Missing});
						}
					}
					else if (targetObj.GetType().IsCOMObject)
					{
						result = outlookShortcuts.GetType().InvokeMember("Add", BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, outlookShortcuts, new object[] {targetObj, name, Type.Missing});
					}
				}
				finally
				{
					if (topFolders != null)
						Globals.ReleaseComObject(topFolders);
					if (mailNameSpace != null)
						Globals.ReleaseComObject(mailNameSpace);
				}
			}			
			return result;
		}

		/// <summary>
		/// Requires GroupObj to be set. For each local shortcut, it attaches the COM shortcut from
		/// AddShortcut and replays that shortcut's cached caption and icon. The COM Shortcuts
		/// collection is fetched once and released in the finally block; an Add that throws stops
		/// the remaining shortcuts.
		/// </summary>
		internal void InstallShortcuts()
		{
			object shortcuts = null;
			if (outlookGroup == null)
				return;
			try
			{
				shortcuts = outlookGroup.GetType().InvokeMember("Shortcuts", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, outlookGroup, null);
				for (int i = 0; i < this.Shortcuts.Count; i++)
				{
					this.Shortcuts[i].ShortcutObj = AddShortcut(shortcuts, this.Shortcuts[i].Target, this.Shortcuts[i].Caption);
					this.Shortcuts[i].SetProperties();
				}
			}
			finally
			{
				if (shortcuts != null)
					Globals.ReleaseComObject(shortcuts);
			}
		}
		#endregion
	}
	#endregion
}
