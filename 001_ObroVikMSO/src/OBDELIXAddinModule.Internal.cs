/*
 * Supports an Office add-in module. It reads the host's version from the registry, gets the host's
 * CommandBars through late-bound COM calls, and routes exceptions from event handlers to an error
 * event and a dialog. It also tests Outlook item-type flags and installs the add-in's UI. Install
 * loads the additional modules and sorts every component into lookup collections by tag or index.
 * It then calls FindDebris to remove command bars and controls that the registry records but the
 * add-in no longer defines, and finally adds command bars and built-in controls. COM objects taken
 * through reflection are released in finally or catch blocks, except objects returned to the
 * caller.
 */
namespace ObroVik.MSO
{
	#region Using directives.

	using System;
	using System.Reflection;
	using System.Timers;
	using System.Xml.XPath;
	using System.ComponentModel;
	using System.Runtime.InteropServices;
	using System.Resources;
	using System.Security;

	using Microsoft.Win32;

	using Extensibility;
	using System.Configuration.Install;
	using System.Runtime.CompilerServices;
	using System.Windows.Forms;

	#endregion

	///  <summary>
	/// Provides the basic functionality of the this add-in. 
	/// </summary>
	public partial class OBDELIXAddinModule : 
		System.ComponentModel.Component, 
		Extensibility.IDTExtensibility2,
		ICustomTaskPaneConsumer,
		IRibbonExtensibility,
		IFormRegionStartup,
		UCOMIConnectionPointContainer, UCOMIEnumConnectionPoints
	{
		#region Methods

		/// <summary>
		/// Builds a short version string from the host's CurVer default value: the text after the
		/// last dot gets ".0" appended, so "Name.Application.12" gives "12.0". An empty string is
		/// returned when a key or value is missing, when there is no dot, when the dot is the first
		/// or last character, or when the suffix is longer than two characters ("123" is rejected).
		/// </summary>
		private string GetAppVersion(OBDELIXOfficeHostApp app)
		{
			string result = String.Empty;
			// The host type is turned into an index by Globals.IndexOfApp, and that index selects
			// the ProgID looked up in Consts.obdelixOfficeProgIDs.
			using (OBDELIXRegistry regCLSID = OBDELIXRegistry.ClassesRoot.OpenKey(Consts.obdelixOfficeProgIDs[Globals.IndexOfApp(app)], false))
				if (regCLSID.CurrentKey != null)
				{
					using (OBDELIXRegistry regCurVer = OBDELIXRegistry.OpenSubKey(regCLSID, "CurVer", false))
						if (regCurVer.CurrentKey != null)
						{
							result = (string)regCurVer.CurrentKey.GetValue(String.Empty, String.Empty);
						}
				}
			if (result != String.Empty)
			{
				int i = result.LastIndexOf('.');
				// i > 0 rejects a leading dot, and the length test rejects a trailing dot, so
				// Substring always gets at least one character.
				if (i > 0 && result.Length > i + 1)
				{
					result = result.Substring(i + 1, result.Length - (i + 1));
					if (result.Length > 0 && result.Length <= 2)
					{
						result = result + ".0";
						return result;
					}
				}
			}
			return String.Empty;
		}

		#region Internal Methods. 

		/// <summary>
		/// Provides access to the CommandBars object of the current host application.
		/// </summary>
		/// <returns>The reference to the CommandBars interface.</returns>
		internal _ICommandBars GetAppCommandBars()
		{
			// MapPoint always gets null. For other hosts, any exception from the late-bound calls
			// below is swallowed and null is returned.
			if (this.applicationType != OBDELIXOfficeHostApp.ohaMapPoint)
				try
				{
					// In Outlook, CommandBars belong to a window, not to the Application, so a bar
					// set exists only while at least one explorer or inspector is open.
					if (this.applicationType == OBDELIXOfficeHostApp.ohaOutlook)
					{
						Object explorersObj         = null;
						Object activeExplorerObj    = null;
						Object inspectorsObj        = null;
						try 
						{
							explorersObj = this.applicationObject.GetType().
								InvokeMember("Explorers", BindingFlags.GetProperty, null, this.applicationObject,null);
							inspectorsObj = this.applicationObject.GetType().
								InvokeMember("Inspectors", BindingFlags.GetProperty, null, this.applicationObject,null);
							int inspCount = 0;
							int explCount = 0;
 
							if (explorersObj != null)
								explCount = Convert.ToInt32(explorersObj.GetType().
									InvokeMember("Count", BindingFlags.GetProperty, null, explorersObj,null));

							if (inspectorsObj != null)
								inspCount = Convert.ToInt32(inspectorsObj.GetType().
									InvokeMember("Count", BindingFlags.GetProperty, null, inspectorsObj,null));

							// With no explorer and no inspector open, ActiveWindow is never
							// queried and null is returned.
							if (inspCount > 0 || explCount > 0)
							{
								object cmdBarsObj = null;
								activeExplorerObj = applicationObject.GetType().
									InvokeMember("ActiveWindow", BindingFlags.GetProperty, null, applicationObject,null);
								if (activeExplorerObj != null)
								{
									// cmdBarsObj is deliberately left out of the finally block,
									// because it is handed to the caller.
									cmdBarsObj = activeExplorerObj.GetType().
										InvokeMember("CommandBars", BindingFlags.GetProperty, null, activeExplorerObj,null);
									if (cmdBarsObj != null)
										return cmdBarsObj as _ICommandBars;
								}
							}
						}
						finally 
						{
							if (activeExplorerObj != null )
								Globals.ReleaseComObject(activeExplorerObj);
							if (inspectorsObj != null)
								Globals.ReleaseComObject(inspectorsObj);
							if (explorersObj != null)
								Globals.ReleaseComObject(explorersObj);
						}
					}
					else if (this.applicationType == OBDELIXOfficeHostApp.ohaInfoPath)
					{
						// countObj holds the Windows collection itself, and its Count property is
						// read from it.
						Object windowObj = null;
						Object countObj = null;
						try
						{
							countObj = this.applicationObject.GetType().
								InvokeMember("Windows", BindingFlags.GetProperty, null, this.applicationObject,null);
							int wndCount = Convert.ToInt32(countObj.GetType().
								InvokeMember("Count", BindingFlags.GetProperty, null, countObj,null));
							if (wndCount > 0)
							{
								// The window at index 0 of the Windows collection is taken. If
								// Count is zero, the method falls through to null.
								windowObj = countObj.GetType().
									InvokeMember("Item", BindingFlags.GetProperty, null, countObj,new Object[]{0});
								return windowObj.GetType().InvokeMember("CommandBars", BindingFlags.GetProperty, null, windowObj,null) as _ICommandBars;
							}
						}
						finally
						{
							if (windowObj != null)
								Globals.ReleaseComObject(windowObj);
							if (countObj !=null )
								Globals.ReleaseComObject(countObj);
						}
					}
					else
						return this.applicationObject.GetType().
							InvokeMember("CommandBars", BindingFlags.GetProperty, null, this.applicationObject,null) 
							as _ICommandBars;
				}
				catch
				{
				}
			return null;
		}

		/// <summary>
		/// Passes a window message's Msg, WParam and LParam to onSendMessage subscribers. A handler
		/// exception is wrapped as OBDELIXExternalException and reported through DoError instead of
		/// propagating to the message source.
		/// </summary>
		private void DoOnSendMessage(Object sender, Message msg)
		{
			if (this.onSendMessage != null)
				try
				{
					OBDELIXSendMessageEventArgs e = new OBDELIXSendMessageEventArgs(msg.Msg, msg.WParam, msg.LParam);
					this.onSendMessage(sender, e);
				}
				catch(Exception x)
				{
					this.DoError(this, OBDELIXExternalException.Wrap(x));
				}
		}

		/// <summary>
		/// onError subscribers run first; if one of them sets Handled, no dialog is shown. sender
		/// must not be null, because its type name goes into the dialog title.
		/// </summary>
		internal void DoError(Object sender, Exception e)
		{
			OBDELIXErrorEventArgs errorArgs = new OBDELIXErrorEventArgs(e);
			if (this.onError != null)
				this.onError(errorArgs);
			if (!errorArgs.Handled)
			{
				string msgDetails;
				// Exceptions wrapped as OBDELIXExternalException come from add-in event code, so the
				// message names the add-in. Any other exception is reported as a library error.
				if (e is OBDELIXExternalException)
					msgDetails = String.Format("An error occured in the code of the {0} add-in. See 'Details' section to get more detailed information about the error.", this.AddinName);
				
				else
					msgDetails = "An error occured in the code of ObroVik .NET (MS Office) library. See 'Details' section to get more detailed information about the error.";
				OBDELIXExceptionManager.ShowDialog(
					String.Format("{0} error: the add-in has fired an exception. ", sender.GetType().FullName),
					msgDetails,
					e, MessageBoxButtons.OK, MessageBoxIcon.Error, OBDELIXExceptionManager.UserErrorDefaultButton.Default);
			}
		}

		/// <summary>
		/// Follows the same pattern as DoOnSendMessage: handler exceptions are wrapped and
		/// reported, not rethrown.
		/// </summary>
		internal void DoOfficeColorSchemeChanged(OfficeColorScheme theme)
		{
			if (this.officeColorSchemeChanged != null)
				try
				{
					this.officeColorSchemeChanged(this, theme);
				}
				catch (Exception x)
				{
					this.DoError(this, OBDELIXExternalException.Wrap(x));
				}
		}

		/// <summary>
		/// Maps item, a default item type from 0 to 7, to one flag: 0 mail, 1 appointment, 2
		/// contact, 3 task, 4 journal, 5 note, 6 post, 7 distribution list. It returns true only if
		/// that flag is set in items. Any other value returns false. Example: item 2 with items
		/// containing olContactItem gives true.
		/// </summary>
		internal bool CheckOlExplorerItemTypes(OBDELIXOlExplorerItemTypes items, int item)
		{
			bool result = false;
			switch (item) 
			{
				case 0:
					if ((items & OBDELIXOlExplorerItemTypes.olMailItem) != OBDELIXOlExplorerItemTypes.olMailItem)
						return false;
					return true;
				case 1:
					if ((items & OBDELIXOlExplorerItemTypes.olAppointmentItem) != OBDELIXOlExplorerItemTypes.olAppointmentItem)
						return false;
					return true;
				case 2:
					if ((items & OBDELIXOlExplorerItemTypes.olContactItem) != OBDELIXOlExplorerItemTypes.olContactItem)
						return false;
					return true;
				case 3:
					if ((items & OBDELIXOlExplorerItemTypes.olTaskItem) != OBDELIXOlExplorerItemTypes.olTaskItem)
						return false;
					return true;
				case 4:
					if ((items & OBDELIXOlExplorerItemTypes.olJournalItem) != OBDELIXOlExplorerItemTypes.olJournalItem)
						return false;
					return true;
				case 5:
					if ((items & OBDELIXOlExplorerItemTypes.olNoteItem) != OBDELIXOlExplorerItemTypes.olNoteItem)
						return false;
					return true;
				case 6:
					if ((items & OBDELIXOlExplorerItemTypes.olPostItem) != OBDELIXOlExplorerItemTypes.olPostItem)
						return false;
					return true;
				case 7:
					if ((items & OBDELIXOlExplorerItemTypes.olDistributionListItem) != OBDELIXOlExplorerItemTypes.olDistributionListItem)
						return false;
					return true;
			}
			return result;
		}

		/// <summary>
		/// item is a numeric class code, and each listed code is tied to one flag; for example, 43
		/// checks olMail and 46 checks olReport. Codes not in the switch return false.
		/// </summary>
		internal bool CheckOlInspectorItemTypes(OBDELIXOlInspectorItemTypes items, int item)
		{
			bool result = false;
			switch (item) 
			{
				case 4:
					if ((items & OBDELIXOlInspectorItemTypes.olRecipient) != OBDELIXOlInspectorItemTypes.olRecipient)
						return false;
					return true;
				case 26:
					if ((items & OBDELIXOlInspectorItemTypes.olAppointment) != OBDELIXOlInspectorItemTypes.olAppointment)
						return false;
					return true;
				case 53:
					if ((items & OBDELIXOlInspectorItemTypes.olMeetingRequest) != OBDELIXOlInspectorItemTypes.olMeetingRequest)
						return false;
					return true;
				case 54:
					if ((items & OBDELIXOlInspectorItemTypes.olMeetingCancellation) != OBDELIXOlInspectorItemTypes.olMeetingCancellation)
						return false;
					return true;
				case 55:
					if ((items & OBDELIXOlInspectorItemTypes.olMeetingResponseNegative) != OBDELIXOlInspectorItemTypes.olMeetingResponseNegative)
						return false;
					return true;
				case 56:
					if ((items & OBDELIXOlInspectorItemTypes.olMeetingResponsePositive) != OBDELIXOlInspectorItemTypes.olMeetingResponsePositive)
						return false;
					return true;
				case 57:
					if ((items & OBDELIXOlInspectorItemTypes.olMeetingResponseTentative) != OBDELIXOlInspectorItemTypes.olMeetingResponseTentative)
						return false;
					return true;
				case 40:
					if ((items & OBDELIXOlInspectorItemTypes.olContact) != OBDELIXOlInspectorItemTypes.olContact)
						return false;
					return true;
				case 42:
					if ((items & OBDELIXOlInspectorItemTypes.olJournal) != OBDELIXOlInspectorItemTypes.olJournal)
						return false;
					return true;
				case 43:
					if ((items & OBDELIXOlInspectorItemTypes.olMail) != OBDELIXOlInspectorItemTypes.olMail)
						return false;
					return true;
				case 45:
					if ((items & OBDELIXOlInspectorItemTypes.olPost) != OBDELIXOlInspectorItemTypes.olPost)
						return false;
					return true;
				case 48:
					if ((items & OBDELIXOlInspectorItemTypes.olTask) != OBDELIXOlInspectorItemTypes.olTask)
						return false;
					return true;
				case 49:
					if ((items & OBDELIXOlInspectorItemTypes.olTaskRequest) != OBDELIXOlInspectorItemTypes.olTaskRequest)
						return false;
					return true;
				case 50:
					if ((items & OBDELIXOlInspectorItemTypes.olTaskRequestUpdate) != OBDELIXOlInspectorItemTypes.olTaskRequestUpdate)
						return false;
					return true;
				case 51:
					if ((items & OBDELIXOlInspectorItemTypes.olTaskRequestAccept) != OBDELIXOlInspectorItemTypes.olTaskRequestAccept)
						return false;
					return true;
				case 52:
					if ((items & OBDELIXOlInspectorItemTypes.olTaskRequestDecline) != OBDELIXOlInspectorItemTypes.olTaskRequestDecline)
						return false;
					return true;
				case 69:
					if ((items & OBDELIXOlInspectorItemTypes.olDistributionList) != OBDELIXOlInspectorItemTypes.olDistributionList)
						return false;
					return true;
				case 46:
					if ((items & OBDELIXOlInspectorItemTypes.olReport) != OBDELIXOlInspectorItemTypes.olReport)
						return false;
					return true;
			}
			return result;
		}

		/// <summary>
		/// Runs two passes over the add-in's registry key. The first pass walks the CommandBars
		/// subkeys, skipping POSITIONS. Each subkey is named by a bar tag, and its default value
		/// holds the bar name. A bar survives only if CommandBarByTag finds a current bar with the
		/// same name. The second pass deletes every Controls entry whose tag has no component in
		/// crlByTag. Both passes swallow exceptions, and crlByTag must already be filled.
		/// </summary>
		private void FindDebris()
		{
			const int wdOrganizerObjectCommandBars = 2;
			bool visible = false;
			OBDELIXCommandBar cmdBar;
			ICommandBar cb;
			ICommandBarControl ctrl;
			object template = null;
			string fullName = string.Empty;

			// for Word documents we need to find the DotTemplate in which the Add-in UI is installed.
			// We need it to be able to remove all Add-in UI with no exceptions.

			var insureApp = this.applicationType == OBDELIXOfficeHostApp.ohaWord && !this.IsRibbonPresent && this.insureCommandBarsSaved;

			if (insureApp)
				try
				{
					template = this.applicationObject.GetType().
						InvokeMember("NormalTemplate", BindingFlags.GetProperty, null, this.applicationObject,null);
					fullName = Convert.ToString(template.GetType().
						InvokeMember("FullName", BindingFlags.GetProperty, null, template,null));
				}
				catch 
				{ 
				}

			try
			{
				using (OBDELIXRegistry pos = OBDELIXRegistry.CurrentUser.OpenKey(GetRegKey(this.applicationType, this.progID) + "\\CommandBars", true))
				{
					if (pos.CurrentKey != null)
					{
						string barName = string.Empty;
						string[] barsNames = pos.CurrentKey.GetSubKeyNames();
						for (int i = 0; i < barsNames.Length; i++)
						{
							using (OBDELIXRegistry bar = OBDELIXRegistry.OpenSubKey(pos, barsNames[i], false))
							{
								if (bar.CurrentKey != null)
								{
									if (Globals.CompareOBDELIXStrings(barsNames[i], "POSITIONS"))
										continue;
									barName = (string)bar.CurrentKey.GetValue("", string.Empty);
									bar.CurrentKey.Close();
									visible = false;
									cmdBar = this.CommandBarByTag(barsNames[i]);
									if (cmdBar != null && Globals.CompareOBDELIXStrings(cmdBar.CommandBarName, barName))
										visible = true;
									if (!visible)
									{
										// The registry record is removed before the host-side
										// removal. That removal swallows its exceptions, so a
										// failure there still leaves the registry cleaned.
										pos.CurrentKey.DeleteSubKey(barsNames[i], false);
										cb = this.FindCommandBarObj(barName) as ICommandBar;
										if (cb != null)
										{
											try
											{
												using (OBDELIXRegistry site = OBDELIXRegistry.CurrentUser.OpenKey(GetRegKey(this.applicationType, this.progID) + "\\Controls", true))
												{
													if (site.CurrentKey != null)
													{
														string subKeyName;
														string[] controlsSubKeys = site.CurrentKey.GetSubKeyNames();
														for (int j = 0; j < controlsSubKeys.Length; j++)
														{
															using (OBDELIXRegistry control = OBDELIXRegistry.OpenSubKey(site, controlsSubKeys[j], true))
															{
																if (control.CurrentKey != null)
																{
																	// Only controls recorded under this bar's name are
																	// removed in this inner loop; other controls are
																	// handled by the second pass.
																	subKeyName = (string)control.CurrentKey.GetValue("CommandBarName", string.Empty);
																	control.CurrentKey.Close();
																	if (subKeyName == barName)
																	{
																		site.CurrentKey.DeleteSubKey(controlsSubKeys[j], false);
																		// The control is searched on the bar first; if it is
																		// not found there, the overload without the bar is
																		// used.
																		ctrl = this.FindControlObj(cb, Type.Missing, controlsSubKeys[j]) as ICommandBarControl;
																		if (ctrl == null)
																			ctrl = this.FindControlObj(Type.Missing, controlsSubKeys[j]) as ICommandBarControl;
																		if (ctrl != null)
																		{
																			// Popups go through DeletePopup so that their nested
																			// controls are removed as well.
																			if (ctrl.Type == MsoControlType.msoControlPopup)
																				this.DeletePopup(ctrl as ICommandBarPopup);
																			else
																				ctrl.Delete(false);
																		}
																	}
																}
															}
														}
													}
												}
											}
											catch {}
											// Built-in bars are never deleted, only cleared of
											// recorded controls. Custom bars lose their remaining
											// controls, then the bar itself, and in Word also its
											// copy in the template.
											if (!cb.BuiltIn)
											{
												try
												{
													for (int j = 1; j <= cb.Controls.Count; j++)
													{
														if (cb.Controls[j].Type == MsoControlType.msoControlPopup)
															this.DeletePopup(cb.Controls[j] as ICommandBarPopup);
														else
															cb.Controls[j].Delete(false);
													}
												}
												catch {}
												cb.Delete();

												if (template != null)
													// for Word documents only (non-empty template here)
													try
													{
														this.applicationObject.GetType().InvokeMember("OrganizerDelete", BindingFlags.InvokeMethod, 
															null, this.applicationObject, new Object[] {fullName, barName, wdOrganizerObjectCommandBars});
													}
													catch {}
											}
										}
									}
								}
							}
						}
					}
				}
			}
			catch {}
			try
			{
				using (OBDELIXRegistry site = OBDELIXRegistry.CurrentUser.OpenKey(GetRegKey(this.applicationType, this.progID) + "\\Controls", true))
				{
					if (site.CurrentKey != null)
					{
						string barName = String.Empty;
						string[] controlsSubKeys = site.CurrentKey.GetSubKeyNames();
						for (int i = 0; i < controlsSubKeys.Length; i++)
						{
							// Only tags that crlByTag maps to null, meaning no current control
							// component has that tag, are treated as leftovers.
							if (this.crlByTag[controlsSubKeys[i]] == null)
							{
								using (OBDELIXRegistry control = OBDELIXRegistry.OpenSubKey(site, controlsSubKeys[i], true))
								{
									if (control.CurrentKey != null)
									{
										barName = (string)control.CurrentKey.GetValue("CommandBarName", String.Empty);
										control.CurrentKey.Close();
										site.CurrentKey.DeleteSubKey(controlsSubKeys[i], false);
									}
								}
								// ctrl is reset so that a control found in an earlier iteration is
								// not deleted again.
								ctrl = null;
								cb = this.FindCommandBarObj(barName) as ICommandBar;
								if (cb != null)
								{
									ctrl = this.FindControlObj(cb, Type.Missing, controlsSubKeys[i]) as ICommandBarControl;
								}
								if (ctrl == null)
									ctrl = this.FindControlObj(Type.Missing, controlsSubKeys[i]) as ICommandBarControl;
								if (ctrl != null)
								{
									if (ctrl.Type == MsoControlType.msoControlPopup)
										this.DeletePopup(ctrl as ICommandBarPopup);
									else
										ctrl.Delete(false);
								}
							}
						}
					}
				}
			}
			catch {}
		}

		/// <summary>
		/// Runs in three stages: load the additional modules, index all components, then clean
		/// leftovers and add command bars, the shortcut manager and built-in controls.
		/// </summary>
		private void Install()
		{
			// Installs the main add-in module and all its additional modules.
			Type moduleType = null;
			OBDELIXAddinAdditionalModule module = null;

			// Only enabled modules with a non-empty ProgID are loaded. A ProgID that COM cannot
			// resolve is searched in assemblies by TryToFindInAssembly. A failure for one module
			// is reported through DoError, and the loop moves on to the next module.
			for (int i = 0; i < this.Modules.Count; i++)
			{
				// The container is created on the first iteration only if it is still null.
				if (this.obdelixComponents == null)
					this.obdelixComponents = new Container();

				if (this.Modules[i].Enabled && this.Modules[i].ModuleProgID != String.Empty)
					try
					{
						moduleType = Type.GetTypeFromProgID(this.Modules[i].ModuleProgID, false);

						if (moduleType == null)
							// try to find the Type in the module's assemblies
							moduleType = this.TryToFindInAssembly(this.Modules[i].ModuleProgID);

						if (moduleType != null)
						{
							module = Activator.CreateInstance(moduleType) as OBDELIXAddinAdditionalModule;
							if (module != null)
							{
								// The module and the main module are linked both ways and
								// initialized before its container is read, and only UI-related
								// component types are copied into obdelixComponents.
								this.Modules[i].SetModule(module);
								module.SetMainModule(this);
								module.InitializeComponents();
								// add additional module's components to this module's components (for fast and consistent installation)
								foreach (IComponent comp in module.GetContainer().Components)
									if (comp is OBDELIXCommandBar || comp is OBDELIXCommandBarControl || comp is OBDELIXBuiltInControl || comp is OBDELIXKeyboardShortcut || comp is OBDELIXOlBarShortcutManager)
										this.obdelixComponents.Add(comp);
							}
						}
					}
					catch (Exception x)
					{
						this.DoError(this, x);
					}
			}

			// prepare collections of components for installation
			cmdByIndex.Clear();
			shortcutByIndex.Clear();
			crlByTag.Clear();
			builtInByTag.Clear();

			if (this.obdelixComponents != null)
			{
				IComponent comp;
				// Only bars with a non-empty name get an index, and the indexes run without gaps
				// from 0. Bars named "A", "" and "B" get 0 and 1.
				int cmdIndex = -1;
				for (int i = 0; i < this.obdelixComponents.Components.Count; i++)
				{
					comp = this.obdelixComponents.Components[i];
					if (comp is OBDELIXCommandBarControl)
					{
						string tag = (comp as OBDELIXCommandBarControl).ControlTag;
						// If two controls share a tag, the later component replaces the earlier
						// one.
						crlByTag[tag] = comp;
					}
					else if (comp is OBDELIXCommandBar)
					{
						OBDELIXCommandBar bar = (comp as OBDELIXCommandBar);
						if (bar.CommandBarName != String.Empty)
						{
							cmdIndex++;
							cmdByIndex[cmdIndex] = comp;
						}
					}
					else if (comp is OBDELIXBuiltInControl)
					{
						string tag = (comp as OBDELIXBuiltInControl).ControlTag;
						builtInByTag[tag] = comp;
					}
					else if (comp is OBDELIXKeyboardShortcut)
					{
						(comp as OBDELIXKeyboardShortcut).AddinModule = this;
						// The current key count is used as the key, so shortcuts get 0, 1, 2 and
						// so on in container order.
						shortcutByIndex[shortcutByIndex.Keys.Count] = comp;
					}
					else if (Globals.IndexOfOBDELIXString(comp.ToString(), "OBDELIXControlAdapter") >= 0)
					{
						// component of the type OBDELIXControlAdapter.[ApplicationName]
						string[] classNamePair = comp.ToString().Split(new char[]{ '.' });
						// The second dot-separated part of the component's text is taken as a
						// field name on the HostType's type. The position of that field among the
						// type's public static fields selects the slot in
						// obdelixControlAdapterClasses.
						int classIndex = Array.IndexOf(HostType.GetType().GetFields(BindingFlags.Static | BindingFlags.Public | BindingFlags.GetField), 
							HostType.GetType().GetField(classNamePair[1], BindingFlags.Static | BindingFlags.Public | BindingFlags.GetField));
						obdelixControlAdapterClasses[classIndex] = comp.GetType();
					}
					else if (Globals.IndexOfOBDELIXString(comp.ToString(), "ADXMAPIManager") >= 0 && this.applicationType == OBDELIXOfficeHostApp.ohaOutlook)
					{
						// The non-public Initialize method is called through reflection, and only
						// when the host is Outlook.
						comp.GetType().InvokeMember("Initialize", BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.InvokeMethod, null, comp, new Object[]{this});
					}
				}

				// FindDebris runs after crlByTag is filled and before any bar is added, so
				// leftovers are removed and current controls are not.
				this.FindDebris();

				// getting the selected explorer item parameters 
				string folderName = "";
				int itemType = 0;
				Object explObj = null;
				Object folderObj = null;
				try
				{
					// The active explorer's current folder supplies the default item type and the
					// full folder name used to enable explorer bars. If this step fails, itemType
					// stays 0 and folderName stays empty.
					if (this.applicationType == OBDELIXOfficeHostApp.ohaOutlook)
					{
						try 
						{
							explObj = applicationObject.GetType().InvokeMember("ActiveExplorer", BindingFlags.GetProperty, null, applicationObject,null);
							if (explObj != null)
							{
								folderObj = explObj.GetType().InvokeMember("CurrentFolder", BindingFlags.GetProperty, null, explObj,null);

								// the selected item parameters 
								if (folderObj != null)
								{
									itemType = Convert.ToInt32(folderObj.GetType().
										InvokeMember("DefaultItemType", BindingFlags.GetProperty, null, folderObj,null));
									folderName = this.GetFullFolderName(folderObj, false);
								}
							}
						}
						catch {}
					}

					// The type tests are checked in order and the first match wins. Inspector bars
					// are skipped here, and explorer bars never reach the generic command-bar
					// branch.
					for (int i = 0; i < this.obdelixComponents.Components.Count; i++)
					{
						comp = this.obdelixComponents.Components[i];
						if (comp is OBDELIXBaseAppEvents )
						{
							(comp as OBDELIXBaseAppEvents).AddinModule = this;
							this.evtByName[(comp as OBDELIXBaseAppEvents).ClassName] = comp;
						}
						else if (comp is OBDELIXOlBarShortcutManager)
						{
							if (this.applicationType == OBDELIXOfficeHostApp.ohaOutlook)
							{
								OBDELIXOlBarShortcutManager manager = comp as OBDELIXOlBarShortcutManager;
								manager.AddinModule = this;
								// The shortcut manager is installed only when Connect succeeds
								// with the active explorer object, which may be null.
								if (manager.Connect(explObj))
								{
									manager.Install();
								}
							}
						}
						else if (comp is OBDELIXOlInspectorCommandBar)
						{
							continue;
						}
						else if (comp is OBDELIXOlExplorerCommandBar)
						{
							if (this.applicationType == OBDELIXOfficeHostApp.ohaOutlook && explObj != null)
							{
								OBDELIXOlExplorerCommandBar expCmdBar = comp as OBDELIXOlExplorerCommandBar;
								// When a ribbon is present, only bars marked UseForRibbon are
								// installed.
								if (!this.isRibbonPresent || expCmdBar.UseForRibbon)
								{
									if (expCmdBar.CommandBarName != String.Empty)
									{
										if (!expCmdBar.BuiltIn)
										{
											// For temporary bars, Position, Left, Top and RowIndex
											// are restored from the saved Positions entry. Missing
											// values default to floating or -1, and a property is
											// written only when the saved value differs.
											if (expCmdBar.Temporary)
											{
												using (OBDELIXRegistry pos = OBDELIXRegistry.CurrentUser.OpenKey(GetRegKey(this.applicationType, this.progID) + "\\CommandBars\\Positions\\" + expCmdBar.CommandBarName, false))
												{
													if (pos.CurrentKey != null)
													{
														int pXY = (int)pos.CurrentKey.GetValue("Position", (int)OBDELIXMsoBarPosition.msoBarFloating);
														if ((int)expCmdBar.Position != pXY)
															expCmdBar.Position = (OBDELIXMsoBarPosition)pXY;
														pXY = (int)pos.CurrentKey.GetValue("Left", -1);
														if (expCmdBar.Left != pXY)
															expCmdBar.Left = pXY;
														pXY = (int)pos.CurrentKey.GetValue("Top", -1);
														if (expCmdBar.Top != pXY)
															expCmdBar.Top = pXY;
														pXY = (int)pos.CurrentKey.GetValue("RowIndex", -1);
														if (expCmdBar.RowIndex != pXY)
															expCmdBar.RowIndex = pXY;
													}
												}
											}
											// ItemTypes checking
											expCmdBar.Enabled = this.CheckExplorerCommandBarVisible(expCmdBar.FolderName, folderName, expCmdBar.FolderNames, expCmdBar.ItemTypes, itemType);
											expCmdBar.Visible = expCmdBar.Enabled;
										}
										
										// controls cycle for OBDELIXOlExplorerCommandBar
										this.ScanOlExplorerControls(itemType, expCmdBar, expCmdBar.Controls);
										// InternalAddCmdBar for the current OBDELIXOlExplorerCommandBar
										this.InternalAddCmdBar(expCmdBar, true);
									}
								}
							}
							else
								(comp as OBDELIXOlExplorerCommandBar).Enabled = false;
						}
						else if (comp is OBDELIXCommandBar)
						{
							OBDELIXCommandBar cmdBar = comp as OBDELIXCommandBar;
							if (!this.isRibbonPresent || cmdBar.UseForRibbon)
							{
								if (cmdBar.CommandBarName != String.Empty)
								{
									switch (this.applicationType)
									{
										case OBDELIXOfficeHostApp.ohaOutlook:
											// In Outlook with no active explorer, generic bars are
											// skipped.
											if (explObj == null)
												continue;
											break;
									}
									// A bar is added only if its SupportedApps flags contain the
									// current host. Access passes false as the second argument.
									if ((cmdBar.SupportedApps & this.applicationType) == this.applicationType)
										this.InternalAddCmdBar(cmdBar, this.applicationType != OBDELIXOfficeHostApp.ohaAccess);
								}
							}
						}
					}

					// Built-in controls are added after all bars, for every host except InfoPath.
					if (this.HostType != OBDELIXOfficeHostApp.ohaInfoPath)
					{
						foreach (object obj in builtInByTag.GetValueList())
						{
							comp = obj as IComponent ;
							if (comp is OBDELIXBuiltInControl)
							{
								this.InternalAddBuiltInControl(comp as OBDELIXBuiltInControl);
							}
						}
					}

				}
				finally
				{
					// The folder and explorer references are released here, after the shortcut
					// manager and explorer bars have used them.
					if (folderObj != null )
						Globals.ReleaseComObject(folderObj);
					if (explObj != null)
						Globals.ReleaseComObject(explObj);
				}
			}
		}

		/// <summary>
		/// Removes nested popups depth-first through the 1-based Controls collection. Errors while
		/// clearing the children are ignored, but an error from deleting the popup itself reaches
		/// the caller.
		/// </summary>
		private void DeletePopup(ICommandBarPopup popup)
		{
			try 
			{
				for (int i = 1; i <= popup.Controls.Count; i++)
				{
					if (popup.Controls[i].Type == MsoControlType.msoControlPopup)
						this.DeletePopup(popup.Controls[i] as ICommandBarPopup);
					else
						popup.Controls[i].Delete(false);
				}
			}
			catch {}
			popup.Delete(false);
		}

		/// <summary>
		/// Searches the Templates collection from 1 to Count for a FullName that matches by
		/// CompareOBDELIXStrings. The matching template is returned unreleased for the caller to
		/// own, and each non-matching template is released. The result is null when nothing matches
		/// or a call fails.
		/// </summary>
		private object FindWordTemplate(string fullName)
		{
			object result = null;
			object wor = null, template = null;
			try
			{
				string rFullName = string.Empty;
				wor = this.applicationObject.GetType().InvokeMember("Templates", BindingFlags.GetProperty, null, this.applicationObject, null);
				var Count = Convert.ToInt32(wor.GetType().
					InvokeMember("Count", BindingFlags.GetProperty, null, wor,null));
				for (int i = 1; i <= Count; i++)
				{
					template = wor.GetType().InvokeMember("Item", BindingFlags.InvokeMethod, null, wor,new Object[] {i});
					rFullName = Convert.ToString(template.GetType().InvokeMember("FullName", BindingFlags.GetProperty, null, template,null));
					if (Globals.CompareOBDELIXStrings(rFullName, fullName))
					{
						result = template;
						break;
					}
					Globals.ReleaseComObject(template);
				}
				Globals.ReleaseComObject(wor);
			}
			catch
			{
				// On failure, the template currently held and the collection are released, and
				// result keeps whatever it held before the failure.
				if (template != null)
					Globals.ReleaseComObject(template);
				if (wor != null)
					Globals.ReleaseComObject(wor);
			}
			return result;
		}

		#endregion Internal Methods.

		#endregion
	}
}
