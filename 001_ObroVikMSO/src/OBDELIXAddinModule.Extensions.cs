/*
 * Maintains the add-in's command bars and controls and reacts to host activity. CommandBarAdd
 * binds a wrapper to an existing host bar of that name or creates one, then records it in the
 * sorted lists cmdByIndex (keyed by position) and crlByTag (keyed by control tag), which the
 * lookup and delete methods share. A keyboard hook (GetMsgProc) turns each fresh key-down into
 * shortcut text, rebuilds crlByShortcut through FindShortcuts and CollectControls, and posts the
 * matched list index to nativeWindow. AccessTick polls Access to raise open, close, current-object
 * and idle events. SetHostApplication detects the host and its version, and both drive the
 * host-specific branches elsewhere.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.IO;
using System.Reflection;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Runtime.Serialization.Formatters.Binary;
using Extensibility;
using ObroVik.MSO;
namespace ObroVik.MSO
{
	/// <summary>
	/// Represents an add-in as a whole.
	/// </summary>
	public partial class OBDELIXAddinModule : System.ComponentModel.Component, IDTExtensibility2,
		ICustomTaskPaneConsumer, IRibbonExtensibility, IFormRegionStartup,
		UCOMIConnectionPointContainer, UCOMIEnumConnectionPoints {
		#region IADXExtensions Members
		/// <summary>
		/// Adds a new command bar to the collection with OBDELIXCommandBar type.
		/// </summary>
		/// <param name="commandBarName">A custom name of command bar instance.</param>
		/// <param name="position">A position of command bar</param>
		/// <param name="temporary">Specifies whether whether the toolbar will be deleted 
		///		if the host application is closed after the toolbar is displayed..</param>
		/// <returns>OBDELIXBaseCommandBar descendant object or null</returns>
		public OBDELIXCommandBar CommandBarAdd(Type commandBarType, string commandBarName, OBDELIXMsoBarPosition position, bool temporary)
		{
			// An empty name, or no component collection, returns null before any host call is
			// made.
			if(obdelixComponents == null || commandBarName == string.Empty)
				return null;
			// Only the type's Name is compared, so any class whose name is one of these three
			// strings passes; any other type gets an error box and null.
			if(!Globals.CompareOBDELIXStrings(commandBarType.Name,"OBDELIXCommandBar") &&
				!Globals.CompareOBDELIXStrings(commandBarType.Name,"OBDELIXOlExplorerCommandBar") &&
				!Globals.CompareOBDELIXStrings(commandBarType.Name, "OBDELIXOlInspectorCommandBar"))
			{
				System.Windows.Forms.MessageBox.Show("Unsupported type.",
					"ObroVik .NET",MessageBoxButtons.OK, MessageBoxIcon.Error);
				return null;
			}
			// If a wrapper with this name is already registered, it is reused and its settings are
			// overwritten below instead of a new instance being created.
			OBDELIXCommandBar acb = CommandBarByName(commandBarName);
			try{
				switch(commandBarType.Name)
				{
					case "OBDELIXCommandBar" :
						if(acb == null) acb = new OBDELIXCommandBar();
						break;
					case "OBDELIXOlExplorerCommandBar" :
						// The Outlook-only bar types are refused with null in every other host,
						// and nothing is created.
						if(HostType == OBDELIXOfficeHostApp.ohaOutlook)
						{
							if(acb == null) acb = new OBDELIXOlExplorerCommandBar();
						}
						else return null;
						break;
					case "OBDELIXOlInspectorCommandBar" :
						if(HostType == OBDELIXOfficeHostApp.ohaOutlook)
						{
							if(acb == null) acb = new OBDELIXOlInspectorCommandBar();
						}
						else return null;
						break;
					default :
					System.Windows.Forms.MessageBox.Show("Unsupported type.",
						"ObroVik .NET",MessageBoxButtons.OK, MessageBoxIcon.Error);
						break;
				}
				if(acb != null)
				{
					acb.AddinModule = this;
					acb.CommandBarName = commandBarName;
					acb.Position = position;
					acb.Temporary = temporary;
					// The wrapper first binds to a host bar that already has this name; only if it
					// is still not connected is a new bar added to the host collection.
					acb.CommandBarObj = FindCommandBarObj(commandBarName);
					if(!acb._IsConnected)
						try
						{
							// The throw sends a failed add into the catch, which disposes the
							// wrapper and returns null instead of handing back an unbound bar.
							acb.CommandBarObj = icmdBars.Add(commandBarName, position, System.Reflection.Missing.Value, temporary);
							if(!acb._IsConnected)
								throw new System.ApplicationException();
						}
						catch{if(acb != null) acb.Dispose(); return null;}
					if(acb._IsConnected)
					{
						// AddToContainer ignores a name that CommandBarByName already finds, so a
						// reused bar is not registered twice.
						AddToContainer(acb);
						acb.CommandBarNameLocal = acb.CommandBarName;

						// Only in Word without the ribbon, and only when insureCommandBarsSaved is
						// set, is a bar created outside the Normal template moved into it: it is
						// copied there by Organizer, deleted from its source, and the source is
						// marked Saved.
						if(HostType== OBDELIXOfficeHostApp.ohaWord && !IsRibbonPresent)
						{
							if(insureCommandBarsSaved)
							{
								object ObjNormalTemplate;
								ObjNormalTemplate	= applicationObject.GetType().InvokeMember("NormalTemplate",
									BindingFlags.GetProperty, null, applicationObject, null);
								if(ObjNormalTemplate!= null)
								{
									string ntPath = Convert.ToString(ObjNormalTemplate.GetType().InvokeMember(
										"FullName", BindingFlags.GetProperty, null, ObjNormalTemplate,null));
									// if a new command bar was added
									// copy it to the normal.dot template and remove it from its temporary location
									if(acb.Context != ntPath)
									{
										string cntPath = acb.Context;
										try
										{
											applicationObject.GetType().InvokeMember("OrganizerCopy",
												BindingFlags.InvokeMethod,null, applicationObject,new Object[]{cntPath, ntPath, acb.CommandBarName, (int) MsoOrganizerObject.msoOrganizerObjectCommandBars});
											applicationObject.GetType().InvokeMember("OrganizerDelete",
												BindingFlags.InvokeMethod,null, applicationObject,new Object[]{cntPath, acb.CommandBarName, (int) MsoOrganizerObject.msoOrganizerObjectCommandBars});

											// Setting Saved to true makes Word treat the source
											// template as unchanged after the organizer edits; any
											// failure in this block is swallowed, so the bar is
											// still returned.
											object theTemplate = FindWordTemplate(cntPath);
											if(theTemplate != null)
											{
												theTemplate.GetType().InvokeMember("Saved",
													BindingFlags.SetProperty, null, theTemplate, new object[] { true });
												Globals.ReleaseComObject(theTemplate);
											}
										}catch{}
									}
								}
							}
						}
						return acb;
					}
				}
			}
			catch
			{
				// Any exception in the outer block disposes the wrapper, including a reused one
				// found by name, and the method returns null.
				if(acb != null) acb.Dispose();
			}
			return null;
		}

		/// <summary>
		/// Adds a specified command bar to the collection.
		/// </summary>
		/// <param name="cmdBar">
		/// OBDELIXCommandBar descendant instance.
		/// </param>
		/// <returns>
		/// The added instance of OBDELIXCommandBar or null.
		/// </returns>
		public OBDELIXCommandBar AddToContainer(OBDELIXCommandBar cmdBar)
		{
			// With no container, nothing is recorded in cmdByIndex either, and the method returns
			// null.
			if(GetContainer() != null && CommandBarByName(cmdBar.CommandBarName) == null)
			{
				// The key is the current count; DeleteFromContainer leaves no gaps, so indexes
				// stay 0..Count-1.
				cmdByIndex[cmdByIndex.GetKeyList().Count] = cmdBar;
				GetContainer().Add(cmdBar);
				return cmdBar;
			}else return null;
		}

		/// <summary>
		/// Adds a specified control to the collection
		/// and to the access point for the event handler.
		/// </summary>
		/// <param name="control">
		/// OBDELIXCommandBarControl descendant instance.
		/// </param>
		/// <returns>
		/// The added instance of OBDELIXCommandBarControl or null.
		/// </returns>
		public OBDELIXCommandBarControl AddToContainer(OBDELIXCommandBarControl control)
		{
			// Tags must be unique: a second control with an existing _ControlTag is refused with
			// null and does not replace the first.
			if(GetContainer() != null && crlByTag[control._ControlTag] == null)
			{
				crlByTag[control._ControlTag] = control;
				GetContainer().Add(control);
				return control;
			}else return null;
		}

		/// <summary>
		/// Removes a specified command bar from the collection.
		/// </summary>
		/// <param name="cmdBar">
		/// OBDELIXBaseCommandBar descendant instance to remove.
		/// </param>
		public void DeleteFromContainer(OBDELIXCommandBar cmdBar)
		{
			// In external connect mode removal does nothing, so the bar stays in both cmdByIndex
			// and the container.
			if(GetContainer() != null && connectMode != OBDELIXConnectMode.obdelix_cm_External)
			{
				// A bar missing from cmdByIndex is still removed from the container.
				int i = cmdByIndex.IndexOfValue(cmdBar);
				if(i >= 0)
				{
					cmdByIndex.RemoveAt(i);
					// The bars after it move down one key, so keys stay equal to positions.
					for(; i < cmdByIndex.Count; i++)
					{
						// Example: keys 0,1,2,3 with key 1 removed leave 0,2,3; at i=1 the bar
						// under key 2 is re-keyed to 1, then at i=2 the bar under key 3 is
						// re-keyed to 2, giving 0,1,2.
						object bar = cmdByIndex.GetByIndex(i);
						cmdByIndex.RemoveAt(i);
						cmdByIndex[i] = bar;
					}
				}
				GetContainer().Remove(cmdBar);
			}
		}

		/// <summary>
		/// Removes a specified control from the collection
		/// and from the access point for the event handler.
		/// </summary>
		/// <param name="control">
		/// OBDELIXCommandBarControl descendant instance to remove.
		/// </param>
		public void DeleteFromContainer(OBDELIXCommandBarControl control)
		{
			if(GetContainer() != null && connectMode != OBDELIXConnectMode.obdelix_cm_External)
			{
				crlByTag.Remove(control.ControlTag);
				GetContainer().Remove(control);
			}
		}

		/// <summary>
		/// Retrieves a CommandBars collection object of host application.
		/// </summary>
		/// <param name="cmdBarName">
		/// A command bar name to look for.
		/// </param>
		/// <returns>
		/// CommandBar instance or null.
		/// </returns>
		public object FindCommandBarObj(string cmdBarName)
		{
			// The host CommandBars object is fetched once and cached in CommandBarsObj for later
			// lookups.
			if(CommandBarsObj == null) CommandBarsObj = GetAppCommandBars();
			if(CommandBarsObj != null)
			{
				_ICommandBars icmds = CommandBarsObj as _ICommandBars;
				try
				{
					// Hosts whose version starts with "9." get a linear, 1-based scan that
					// compares names with CompareOBDELIXStrings; other hosts use the collection's
					// name indexer.
					if(Globals.IndexOfOBDELIXString(hostVersion, "9.") == 0)
					{
						for(int n = 1;n <= icmds.Count;n ++)
						{
							if(Globals.CompareOBDELIXStrings(icmds[n].Name, cmdBarName))
								return icmds[n];
						}

					}else
						return icmds[cmdBarName];
				}catch{}
			}
			// Every failure path, including any exception from the COM calls, ends in null.
			return null;
		}

		/// <summary>
		/// Retrieves a control object with id of control.
		/// </summary>
		/// <param name="cmdBar">
		/// An instance of ICommandBar interface
		/// </param>
		/// <param name="type">
		/// Control type.
		/// </param>
		/// <param name="id">
		/// ID of control.
		/// </param>
		/// <returns>
		/// A System.Object instace.
		/// </returns>
		public object FindControlObj(object cmdBar, object type, int id)
		{
			if(cmdBar != null)
			{
				try
				{
					// A null, Missing or msoControlCustom type is passed as Missing so the search
					// matches any control type; the final true makes FindControl search
					// recursively through the bar's popups.
					if(type != null && type != System.Reflection.Missing.Value && !type.Equals(MsoControlType.msoControlCustom))
						return (cmdBar as ICommandBar).FindControl((MsoControlType)type, id,
							System.Reflection.Missing.Value, System.Reflection.Missing.Value,true);
					return (cmdBar as ICommandBar).FindControl(System.Reflection.Missing.Value, id,
					System.Reflection.Missing.Value, System.Reflection.Missing.Value,true);
				}catch{}
			}
			return null;
		}

		/// <summary>
		/// Retrieves a control object.
		/// </summary>
		/// <param name="cmdBar">
		/// An instance of ICommandBar interface
		/// </param>
		/// <param name="type">
		/// Control type.
		/// </param>
		/// <param name="tag">
		/// Tag of control.
		/// </param>
		/// <returns>
		/// A System.Object instace.
		/// </returns>
		public object FindControlObj(object cmdBar, object type, string tag)
		{
			if(cmdBar != null)
			{
				try
				{
					// The same type rule as the id overload applies, but the match is by Tag
					// instead of Id.
					if(type != null && type != System.Reflection.Missing.Value && !type.Equals(MsoControlType.msoControlCustom))
						return (cmdBar as ICommandBar).FindControl((MsoControlType)type, System.Reflection.Missing.Value,
							tag, System.Reflection.Missing.Value, true);
					return (cmdBar as ICommandBar).FindControl(System.Reflection.Missing.Value, System.Reflection.Missing.Value,
						tag, System.Reflection.Missing.Value, true);
				}catch{}
			}
			return null;
		}

		/// <summary>
		/// Retrieves a built-in control object.
		/// </summary>
		/// <param name="type">
		/// A control type.
		/// </param>
		/// <param name="id">
		/// ID of control.
		/// </param>
		/// <returns>
		/// A System.Object instace.
		/// </returns>
		public object FindControlObj(object type, int id)
		{
			// Unlike the two-argument overloads above, this search covers all host command bars,
			// not one bar.
			if(CommandBarsObj == null) CommandBarsObj = GetAppCommandBars();
			if(CommandBarsObj != null)
			{
				try
				{
					if(type != null && type != System.Reflection.Missing.Value && !type.Equals(MsoControlType.msoControlCustom))
						return icmdBars.FindControl((MsoControlType)type, id,
							System.Reflection.Missing.Value, System.Reflection.Missing.Value);
					return icmdBars.FindControl(System.Reflection.Missing.Value, id,
						System.Reflection.Missing.Value, System.Reflection.Missing.Value);
				}
				catch{}

			}
			return null;
		}

		/// <summary>
		/// Retrieves a built-in control object.
		/// </summary>
		/// <param name="type">
		/// A control type.
		/// </param>
		/// <param name="tag">
		/// Tag of control.
		/// </param>
		/// <returns>
		/// A System.Object instace.
		/// </returns>
		public object FindControlObj(object type, string tag)
		{
			// Works like the id overload, matching the first control across all host bars whose
			// Tag equals tag.
			if(CommandBarsObj == null) CommandBarsObj = GetAppCommandBars();
			if(CommandBarsObj != null)
			{
				try
				{
					if(type != null && type != System.Reflection.Missing.Value && !type.Equals(MsoControlType.msoControlCustom))
						return icmdBars.FindControl((MsoControlType)type, System.Reflection.Missing.Value,
							tag, System.Reflection.Missing.Value);
					return  icmdBars.FindControl(System.Reflection.Missing.Value, System.Reflection.Missing.Value,
						tag, System.Reflection.Missing.Value);
				}catch{}
			}
			return null;
		}

		#endregion

		/// <summary>
		/// Returns a container with collected objects.
		/// </summary>
		/// <returns>An IContainer instance.</returns>
		public virtual System.ComponentModel.IContainer GetContainer()
		{
			// This returns null, and then AddToContainer and DeleteFromContainer do nothing; a
			// derived class that overrides it supplies the container.
			return null;
		}

		private bool IsRibbonPresent
		{
			get
			{
				return isRibbonPresent;
			}
		}

		#region Private
		/// <summary>
		/// Resolves the ProgID to its CLSID, reads the default value under InprocServer32, and
		/// returns true only if that file name is one of the two loader names, the second built
		/// from this assembly's name.
		/// </summary>
		private bool IsLoader(string progID)
		{
			Type type = System.Type.GetTypeFromProgID(progID,false);
			if(type != null)
			{
				// Format "B" writes the GUID in braces, which is the shape of the registry key
				// name under CLSID.
				using(OBDELIXRegistry key = OBDELIXRegistry.ClassesRoot.OpenKey("CLSID\\" + type.GUID.ToString("B") + "\\InprocServer32",false))
				{
					if(key.CurrentKey != null)
					{
						string dllName = (string) key.CurrentKey.GetValue("",string.Empty);
						if(dllName != string.Empty)
						{
							string fileName = Path.GetFileName(dllName);
							if(Globals.CompareOBDELIXStrings(fileName, "adxloader.dll") || Globals.CompareOBDELIXStrings(fileName, "adxloader." +  base.GetType().Assembly.GetName().Name + ".dll"))
								return true;
						}
					}
				}
			}
			return false;
		}
		/// <summary>
		/// Raises the named event on every sink attached to the connection point for extID; an
		/// exception from one sink ends the loop, and it is reported through DoError.
		/// </summary>
		private void DoExtensionEvent(Guid extID, string eventName, object[] args)
		{
			try
			{
				ConnectionPoint cpoint = FindSink(extID);
				if(cpoint != null)
				{
					foreach(OBDELIXExtensionsSinkClass s in cpoint)
						s.DoEvent(eventName, args);
				}
			}
			catch(Exception e)
			{
				DoError(this, OBDELIXExtensionsException.Wrap(e, Consts.OBDELIXExtensionsID.ToString("D")));
			}
		}

		/// <summary>
		/// Walks the controls recursively, mapping each button's upper-cased shortcut text and its
		/// Alt accelerator to the control. For example, caption "&amp;Save" gives p=0 and key
		/// "ALT+S"; a caption ending in "&amp;" adds no Alt entry. A later control overwrites an
		/// earlier one that has the same key.
		/// </summary>
		private void CollectControls(OBDELIXBaseControlCollection controls)
		{
			string s;
			for(int n = 0; n < controls.Count; n ++)
			{
				OBDELIXCommandBarControl control = controls[n] as OBDELIXCommandBarControl;
				if(control._ControlType != null)
				{
					if(control._ControlType.Equals(MsoControlType.msoControlButton))
					{
						if(((s = control.AsButton._ShortcutText) != null) && s != string.Empty)
							crlByShortcut[Globals.ToUpperOBDELIXString(control.AsButton._ShortcutText)] = control;
						s = control.AsButton.Caption;
						int p = Globals.IndexOfOBDELIXString(s,"&");
						if(p >= 0 && s.Length > p + 1)
						{
							string ss = Globals.ToUpperOBDELIXString(s.Substring(p + 1, 1));
							crlByShortcut["ALT+" + ss] = control;
						}
					}
					// Popups are descended into, so buttons at any depth of a menu are collected.
					if(control._ControlType.Equals(MsoControlType.msoControlPopup))
						CollectControls((control.AsPopup.Controls as OBDELIXBaseControlCollection));
				}
			}
		}

		/// <summary>
		/// The item types must match first; then an empty or "*" folder name matches every folder,
		/// and otherwise the explorer's folder must be in folders or equal barFolderName.
		/// </summary>
		internal bool CheckExplorerCommandBarVisible(string barFolderName, string expFolderName,
			OBDELIXFolderNamesCollection folders, OBDELIXOlExplorerItemTypes barItemTypes, int expItemClass)
		{
			bool bVisible = false;
			if(CheckOlExplorerItemTypes(barItemTypes, expItemClass))
			{
				if(barFolderName == string.Empty || Globals.CompareOBDELIXStrings(barFolderName, "*"))
					bVisible = true;
				else if(folders.IndexOfString(expFolderName) >= 0 || Globals.CompareOBDELIXStrings(barFolderName, expFolderName))
					bVisible = true;
			}
			return bVisible;
		}

		/// <summary>
		/// Same folder rules as the explorer check, with the item-type test applied last.
		/// </summary>
		internal bool CheckInspectorCommandBarVisible(string barFolderName, string insFolderName,
			OBDELIXFolderNamesCollection folderNames, OBDELIXOlInspectorItemTypes barItemTypes, int itemClass)
		{
			return (barFolderName == string.Empty || Globals.CompareOBDELIXStrings(barFolderName, "*")
				|| Globals.CompareOBDELIXStrings(barFolderName, insFolderName)
				|| folderNames.IndexOfString(insFolderName) >= 0) &&
				CheckOlInspectorItemTypes(barItemTypes, itemClass);
		}

		/// <summary>
		/// Rebuilds crlByShortcut from scratch; GetMsgProc calls it on every qualifying key-down so
		/// the table follows the current window. Keyboard shortcuts go in first, so a control with
		/// the same key text replaces them.
		/// </summary>
		private void FindShortcuts()
		{
			crlByShortcut.Clear();
			OBDELIXCommandBar cmdBar;

			for(int n = 0; n < shortcutByIndex.Count; n ++)
			{
				OBDELIXKeyboardShortcut shortcut = shortcutByIndex[n] as OBDELIXKeyboardShortcut;
				// The mask test needs every bit of HostType in SupportedApps, and entries with
				// empty text are skipped.
				if((shortcut.SupportedApps & HostType) == HostType && shortcut.ShortcutText != string.Empty)
					crlByShortcut[Globals.ToUpperOBDELIXString(shortcut.ShortcutText)] = shortcut;
			}

			if(HostType == OBDELIXOfficeHostApp.ohaOutlook)
			{
				#region Outlook Shortcuts
				object activeWindow = null;
				IntPtr activeWindowPtr = IntPtr.Zero;
				try
				{
					bool bExpFound = false;
					object item = null, curFolder = null;
					// ActiveWindow is invoked as a method; both the RCW and the raw pointer taken
					// from it are released in the outer finally.
					activeWindow = HostApplication.GetType().InvokeMember("ActiveWindow", BindingFlags.InvokeMethod, null, HostApplication, null);
					if(activeWindow != null)
					{
						Guid iidExplorer = Guid.Empty;
						IntPtr iExplorer = IntPtr.Zero;
						// QueryInterface on the raw IUnknown tests which interface the window
						// supports; each success adds a reference that the inner finally releases.
						activeWindowPtr = Marshal.GetIUnknownForObject(activeWindow);
						try
						{
							// If the window supports this first interface ID, explorer and plain
							// bars are collected and the method returns before the inspector
							// check.
							iidExplorer = new Guid("00063003-0000-0000-C000-000000000046");
							Marshal.QueryInterface(activeWindowPtr, ref iidExplorer, out iExplorer);
							if(iExplorer != IntPtr.Zero)
							{
								bExpFound = true;
								int iFolderType;
								for(int n = 0; n < CommandBarsCount; n ++)
								{
									cmdBar = cmdByIndex[n] as OBDELIXCommandBar;
									if((cmdBar.SupportedApps & HostType) == HostType && !(cmdBar is OBDELIXOlInspectorCommandBar))
									{
										if(cmdBar is OBDELIXOlExplorerCommandBar)
										{
											if((!IsRibbonPresent || cmdBar.UseForRibbon))
											{
												if(!cmdBar.BuiltIn)
												{
													// If CurrentFolder or DefaultItemType cannot be
													// read, iFolderType stays 0 and that is what the
													// item-type check receives.
													iFolderType = 0;
													curFolder = null;
													OBDELIXOlExplorerCommandBar bar = cmdBar as OBDELIXOlExplorerCommandBar;
													try
													{
														curFolder = activeWindow.GetType().InvokeMember("CurrentFolder", BindingFlags.GetProperty, null, activeWindow, null);
														iFolderType = Convert.ToInt32(curFolder.GetType().InvokeMember("DefaultItemType", BindingFlags.GetProperty, null, curFolder, null));
													}catch{
													}
													finally
													{
														if(curFolder != null)
															Globals.ReleaseComObject(curFolder);
													}
													// A custom explorer bar adds its controls only when
													// it is enabled, connected and matches the folder's
													// item type; built-in bars skip these checks.
													if(cmdBar.Enabled && cmdBar._IsConnected && CheckOlExplorerItemTypes((cmdBar as OBDELIXOlExplorerCommandBar).ItemTypes, iFolderType))
														CollectControls(bar.Controls);
												}
												else CollectControls(cmdBar.Controls);
											}
										}
										else CollectControls(cmdBar.Controls);
									}
								}

							}
						}finally
						{
							if(iExplorer != IntPtr.Zero)
								Marshal.Release(iExplorer);
						}
						// The pointer is cleared so the inspector block's finally does not release
						// the explorer reference a second time.
						iExplorer = IntPtr.Zero;
						if(bExpFound) return;

						try
						{

							// When the window supports this second interface ID, only inspector
							// bars are considered, matched on the Class of the current item.
							iidExplorer = new Guid("00063005-0000-0000-C000-000000000046");
							Marshal.QueryInterface(activeWindowPtr, ref iidExplorer, out iExplorer);
							int iItem;
							if(iExplorer != IntPtr.Zero)
							{
								for(int n = 0; n < CommandBarsCount; n ++)
								{
									cmdBar = cmdByIndex[n] as OBDELIXCommandBar;
									if((cmdBar.SupportedApps & HostType) == HostType && cmdBar is OBDELIXOlInspectorCommandBar)
									{
										if((!IsRibbonPresent || cmdBar.UseForRibbon))
										{
											if(!cmdBar.BuiltIn)
											{
												// If CurrentItem or its Class cannot be read, iItem
												// stays 0 for the item-type check.
												iItem = 0;
												try
												{
													item = activeWindow.GetType().InvokeMember("CurrentItem", BindingFlags.GetProperty, null, activeWindow, null);
													iItem = Convert.ToInt32(item.GetType().InvokeMember("Class", BindingFlags.GetProperty, null, item, null));
												}catch{}
												finally
												{
													if(item != null)
														Globals.ReleaseComObject(item);
												}
												if(cmdBar.Enabled && cmdBar._IsConnected && CheckOlInspectorItemTypes((cmdBar as OBDELIXOlInspectorCommandBar).ItemTypes, iItem))
													CollectControls(cmdBar.Controls);
											}
											else CollectControls(cmdBar.Controls);
										}
									}
								}
							}
						}finally
						{
							if(iExplorer != IntPtr.Zero)
								Marshal.Release(iExplorer);
						}
					}
				}finally
				{
					// The IUnknown from GetIUnknownForObject carries its own reference and is
					// released apart from the RCW.
					if(activeWindowPtr != IntPtr.Zero)
						Marshal.Release(activeWindowPtr);
					if(activeWindow != null)
						Globals.ReleaseComObject(activeWindow);
				}
				#endregion
			}else
			{
				// In hosts other than Outlook, the Outlook bar types are excluded; when the ribbon
				// is present, only bars marked UseForRibbon take part.
				for(int n = 0; n < CommandBarsCount; n ++)
				{
					cmdBar = cmdByIndex[n] as OBDELIXCommandBar;
					if((!IsRibbonPresent || cmdBar.UseForRibbon))
					{
						if(!(cmdBar is OBDELIXOlExplorerCommandBar) && !(cmdBar is OBDELIXOlInspectorCommandBar) &&
							(cmdBar.SupportedApps & HostType) == HostType)
							CollectControls(cmdBar.Controls);
					}
				}
			}
		}

		private void SendAsyncProcHandler(int hwnd, uint uMsg, uint dwData, int lResult)
		{

		}

		/// <summary>
		/// Hook callback; under the Win32 hook rules a negative nCode must go straight to
		/// CallNextHookEx without being examined.
		/// </summary>
		private int GetMsgProc(int nCode, IntPtr wParam, IntPtr lParam)
		{
			// not handled
			if (nCode < 0)
				return Win32.CallNextHookEx(hostWndHook, nCode, wParam, lParam);
			try
			{
                const uint REPEAT_MASK = 0x40000000; // previous key state (0=UP, 1=DOWN)
                const uint UP_MASK = 0x80000000; // transition state (0=DOWN, 1=UP)
				if (nCode == 0 && wParam != IntPtr.Zero && lParam != IntPtr.Zero)
				{
					// Only a first key-down passes on: for example, lParam 0x40000001 gives
					// bRepeat 1 and is ignored, and any value with the top bit set gives bUp 1.
					uint bRepeat = (uint)(((lParam.ToInt32() & REPEAT_MASK) >> 30));
					uint bUp = (uint)(((lParam.ToInt32() & UP_MASK) >> 31));
					if(nativeWindow != null)
					{
						int key = wParam.ToInt32();
						if (!nativeWindow.Handle.Equals((System.IntPtr)System.IntPtr.Zero))
						{
							// Each modifier counts as down if either its left or its right key
							// tests set.
							bool bCtrl = (Win32.GetKeyState(Consts.VK_LCONTROL) & 0x100) == 0x100 || (Win32.GetKeyState(Consts.VK_RCONTROL) & 0x100) == 0x100;
							bool bShift = (Win32.GetKeyState(Consts.VK_LSHIFT) & 0x100) == 0x100 || (Win32.GetKeyState(Consts.VK_RSHIFT) & 0x100) == 0x100;
							bool bAlt = (Win32.GetKeyState(Consts.VK_LMENU) & 0x100) == 0x100 || (Win32.GetKeyState(Consts.VK_RMENU) & 0x100) == 0x100;
							// Presses of Ctrl, Shift or Alt alone are skipped, so a modifier never
							// forms a shortcut by itself.
							if(key != (int)Keys.ControlKey && key != (int)Keys.ShiftKey && key != (int)Keys.Menu && bRepeat == 0 && bUp == 0)
							{
								// Example: Ctrl+Shift+S gives "Ctrl+Shift+S", which is looked up
								// upper-cased as "CTRL+SHIFT+S" in the table FindShortcuts has
								// just rebuilt.
								string shortcutString = TranslateToString(bCtrl, bShift, bAlt, key);
								FindShortcuts();
								int index = crlByShortcut.IndexOfKey(Globals.ToUpperOBDELIXString(shortcutString));
								// fixing Return Enter problem
								if(index == -1 && Globals.IndexOfOBDELIXString(shortcutString,"return") > -1)
									index = crlByShortcut.IndexOfKey(Globals.ToUpperOBDELIXString(shortcutString).Replace("RETURN","ENTER"));
								if(index >= 0)
								{
									// The sorted-list index itself is sent as wParam, so whatever
									// handles nativeWindow's message must read it against the same
									// crlByShortcut order built for this key press.
									object target = crlByShortcut[crlByShortcut.GetKeyList()[index]];
									if(target is OBDELIXKeyboardShortcut)
									{
										if((target as OBDELIXKeyboardShortcut).Enabled)
										{
											// SendMessageCallback returns without waiting;
											// returning 1 skips the next hook. A disabled keyboard
											// shortcut falls through to CallNextHookEx.
											Win32.SendMessageCallback(nativeWindow.Handle,0x100u,
												(System.IntPtr)index,
												System.IntPtr.Zero,
												sendAsyncProc, 0);
											return 1;
										}
									}
									else
									{
										Win32.SendMessageCallback(nativeWindow.Handle,0x100u,
											(System.IntPtr)index,
											System.IntPtr.Zero,
											sendAsyncProc, 0);
										return 1;
									}
								}
							}
						}
					}}
			}catch{}
			// Unmatched keys and any exception from the lookup reach the next hook.
			return Win32.CallNextHookEx(hostWndHook, nCode, wParam, lParam);
		}

		/// <summary>
		/// Builds text in the fixed order Ctrl, Shift, Alt, then the key's enum name, e.g. Ctrl+Alt
		/// with F5 gives "Ctrl+Alt+F5"; Alt alone gives "Alt+" plus the key.
		/// </summary>
		private string TranslateToString(bool ctrl, bool shift, bool alt, int key)
		{
			string shortcutText = string.Empty;
			Keys k = (Keys)key;
			if(!ctrl && !shift && alt)
			{
				shortcutText = "Alt+" + k.ToString();
			}else
			{
				if(ctrl) shortcutText += "Ctrl+";
				if(shift) shortcutText += "Shift+";
				if(alt) shortcutText += "Alt+";
				shortcutText += k.ToString();
			}
			return shortcutText;
		}

		#endregion
		#region Internal
		/// <summary>
		/// Returns the adapter type for the current host from obdelixControlAdapterClasses, or null
		/// at design time.
		/// </summary>
		internal Type ControlAdapterClass
		{
			get
			{
				if(base.DesignMode) return null;
                return obdelixControlAdapterClasses[Globals.IndexOfApp(HostType)];
			}
		}

		/// <summary>
		/// These accessors return the module's own lists, not copies, so a caller's changes affect
		/// the lookups above.
		/// </summary>
		internal SortedList GetControlTagList()
		{
			return crlByTag;
		}

		internal SortedList GetBuiltInControlTagList()
		{
			return builtInByTag;
		}

		internal SortedList GetCommandBarList()
		{
			return cmdByIndex;
		}

		internal SortedList GetControlShortcutList()
		{
			return crlByShortcut;
		}

		internal ArrayList GetExplorerList()
		{
			return explorerList;
		}

		internal ArrayList GetInspectorList()
		{
			return inspectorList;
		}

		/// <summary>
		/// Polls Access on a timer and keeps dbLoaded and dbFullName in step with the current
		/// project, raising open, close, current-object-changed or idle events.
		/// </summary>
		private void AccessTick(object sender, System.EventArgs e)
		{
			// The flag blocks re-entry while the tick is running. It is cleared, and the project
			// released, even when a COM call throws.
			if (!timerLocked)
			{
				timerLocked = true;
				object currentProject = null;
				try
				{
					currentProject = applicationObject.GetType().InvokeMember("CurrentProject", BindingFlags.GetProperty, null, applicationObject, null);
					if (currentProject != null)
					{
						string currentProjectName = "";
						bool isItOpen = false;
						try
						{
							isItOpen = System.Convert.ToBoolean(currentProject.GetType().InvokeMember("IsConnected", BindingFlags.GetProperty, null, currentProject, null));
							currentProjectName = System.Convert.ToString(currentProject.GetType().InvokeMember("FullName", BindingFlags.GetProperty, null, currentProject, null));
						}catch{}
						if (isItOpen)
						{
							// Example: loaded "A" and current "B" makes this block close A and
							// clear the bars' host objects, and the next block then opens B.
							if (dbLoaded && (dbFullName != currentProjectName))
							{
								if (evtByName["Microsoft Access Events"] is OBDELIXAccessAppEvents)
									(evtByName["Microsoft Access Events"] as OBDELIXAccessAppEvents).DoCloseDatabase();
								ClearAccessCommandBarsInterfaces();
							}
							if ((!dbLoaded) || (dbFullName != currentProjectName))
							{
								dbLoaded = true;
								// The first Access events component is registered under its
								// ClassName, but the events are raised only through the key
								// "Microsoft Access Events", so they fire only when ClassName
								// equals that key.
								if(obdelixComponents != null)
									foreach(System.ComponentModel.IComponent co in obdelixComponents.Components)
										if(co is OBDELIXAccessAppEvents)
										{
											(co as OBDELIXAccessAppEvents).AddinModule = this;
											evtByName[(co as OBDELIXAccessAppEvents).ClassName] = co;
											break;
										}
								if (evtByName["Microsoft Access Events"] is OBDELIXAccessAppEvents)
									(evtByName["Microsoft Access Events"] as OBDELIXAccessAppEvents).DoOpenDatabase();
								dbFullName = currentProjectName;
								// Errors from Install are swallowed, so the tick still completes
								// and the lock is released.
								try{Install();}catch{}
							}
							else
							{
								string monitorObjName = null;
								OBDELIXAcObjectType monitorObjType = OBDELIXAcObjectType.obdelixAcDefault;
								OBDELIXAcObjectState monitorObjState = OBDELIXAcObjectState.acObjStateDefault;
								try
								{
									monitorObjName = Convert.ToString(applicationObject.GetType().InvokeMember("CurrentObjectName", BindingFlags.GetProperty, null, applicationObject, null));
									monitorObjType = (OBDELIXAcObjectType)Convert.ToInt32(applicationObject.GetType().InvokeMember("CurrentObjectType", BindingFlags.GetProperty, null, applicationObject, null));
									// The object state is queried only when there is a current
									// object name; otherwise it stays at its default.
									if(monitorObjName != null && monitorObjName != string.Empty)
										monitorObjState = (OBDELIXAcObjectState)(Convert.ToInt32(applicationObject.GetType().InvokeMember("SysCmd", BindingFlags.InvokeMethod, null, applicationObject,
											new Object[] {(int) OBDELIXAcSysCmdAction.acSysCmdGetObjectState, monitorObjType, monitorObjName})));
								}catch{}
								// A change in any of name, type or state updates the cached values
								// and fires one change event; a tick with no change raises the
								// idle event instead.
								if(monitorObjName != currentObjectName || monitorObjType != currentObjectType ||	monitorObjState != currentObjectState)
								{
									currentObjectName = monitorObjName;
									currentObjectType = monitorObjType;
									currentObjectState = monitorObjState;
									if (evtByName["Microsoft Access Events"] is OBDELIXAccessAppEvents)
										(evtByName["Microsoft Access Events"] as OBDELIXAccessAppEvents).DoCurrentObjectChanged(currentObjectName, currentObjectType, currentObjectState);
								}
								else if (evtByName["Microsoft Access Events"] is OBDELIXAccessAppEvents)
									(evtByName["Microsoft Access Events"] as OBDELIXAccessAppEvents).DoAccessIdle();
							}
						}else if (dbLoaded)
						{
							dbLoaded = false;
							// When the project is no longer connected, the name read this tick,
							// which may be empty, is stored and the close event fires once.
							dbFullName = currentProjectName;
							if (evtByName["Microsoft Access Events"] is OBDELIXAccessAppEvents)
								(evtByName["Microsoft Access Events"] as OBDELIXAccessAppEvents).DoCloseDatabase();
							ClearAccessCommandBarsInterfaces();
						}
					}
				}
				finally
				{
					if (currentProject != null) Globals.ReleaseComObject(currentProject);
					timerLocked = false;
				}
			}
		}

		/// <summary>
		/// Drops the host objects held by every command bar, control and built-in control
		/// component, so none of them keeps a reference from the closed database.
		/// </summary>
		private void ClearAccessCommandBarsInterfaces()
		{
			if(obdelixComponents != null)
				foreach(System.ComponentModel.IComponent co in obdelixComponents.Components)
				{
					if(co is OBDELIXCommandBar)
						(co as OBDELIXCommandBar).CommandBarObj = null;
					else if(co is OBDELIXCommandBarControl)
						(co as OBDELIXCommandBarControl).ControlObj = null;
					else if(co is OBDELIXBuiltInControl)
						(co as OBDELIXBuiltInControl).ControlObj = null;
				}
		}

		/// <summary>
		/// Identifies the host from its Name, or ProductName if Name cannot be read, then sets
		/// applicationType, hostVersion and the ribbon flag.
		/// </summary>
		private void SetHostApplication()
		{
			object objApplicationName = null;
			try{objApplicationName = applicationObject.GetType().InvokeMember("Name",
					BindingFlags.GetProperty, null, applicationObject, null);
			}catch{}
			if(objApplicationName == null)
				try{objApplicationName = applicationObject.GetType().InvokeMember("ProductName",
						BindingFlags.GetProperty, null, applicationObject, null);
				}catch{}
			if(objApplicationName != null)
			{
				applicationName = (string)objApplicationName;
				for(int n = 0; n < Consts.obdelixOfficeAppNames.Length; n ++)
				{
					// A name matches either the full application name or its key. The index n also
					// selects the nth public static field of OBDELIXOfficeHostApp, so the order of
					// Consts.obdelixOfficeAppNames must match the enum's declaration order.
					int p = Globals.IndexOfOBDELIXString(applicationName,Consts.obdelixOfficeAppNames[n]);
					if(p == -1) p = Globals.IndexOfOBDELIXString(applicationName,
									Consts.obdelixOfficeAppKeys[n]);
					if(p >= 0)
					{
						applicationName = Consts.obdelixOfficeAppNames[n];
						// The enum's public static fields are returned in declaration order, so
						// fields[n] is the host value paired with names entry n.
						System.Reflection.FieldInfo[] fields
							= applicationType.GetType().GetFields(BindingFlags.Public | BindingFlags.Static | BindingFlags.DeclaredOnly);
						applicationType = (OBDELIXOfficeHostApp)fields[n].GetValue(applicationType);
						break;
					}
				}
				// If no name matched, applicationType keeps its earlier value; when that is
				// ohaNone a warning appears and no version is read.
				if(applicationType == OBDELIXOfficeHostApp.ohaNone)
				{
					System.Windows.Forms.MessageBox.Show("Unknown application (" + objApplicationName + ").", "ObroVik .NET", MessageBoxButtons.OK,MessageBoxIcon.Warning);
					return;
				}
				if(applicationType== OBDELIXOfficeHostApp.ohaAccess)
					hostVersion= GetAppVersion(OBDELIXOfficeHostApp.ohaAccess);
				else
				{
					try
					{
						// Excel's Version is read with the current UI culture; if reading the
						// version fails for any host, it falls back to GetAppVersion.
						if(applicationType == OBDELIXOfficeHostApp.ohaExcel)
							hostVersion = Convert.ToString(applicationObject.GetType().InvokeMember("Version",
								BindingFlags.GetProperty, null, applicationObject, null, CultureInfo.CurrentUICulture));
						else
							hostVersion = Convert.ToString(applicationObject.GetType().InvokeMember("Version",
								BindingFlags.GetProperty, null, applicationObject, null));
					}catch{hostVersion = GetAppVersion(applicationType);}
				}
				// This method sets isRibbonPresent only for these five hosts, and only when the
				// version starts with "12.".
				if((applicationType == OBDELIXOfficeHostApp.ohaAccess ||
					applicationType == OBDELIXOfficeHostApp.ohaExcel ||
					applicationType == OBDELIXOfficeHostApp.ohaWord  ||
					applicationType == OBDELIXOfficeHostApp.ohaOutlook ||
					applicationType == OBDELIXOfficeHostApp.ohaPowerPoint)
					&& Globals.IndexOfOBDELIXString(hostVersion, "12.") == 0)
				{
					isRibbonPresent = true;
				}
			}else
				System.Windows.Forms.MessageBox.Show("Unknown application (" + objApplicationName + ").", "ObroVik .NET", MessageBoxButtons.OK, MessageBoxIcon.Warning);
		}

		#endregion
	}
}
