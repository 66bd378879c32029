/*
 * Builds the Office ribbon XML for this add-in module and handles the COM callbacks around it:
 * task pane creation and cleanup, Outlook form region requests, and late-bound queries on built-in
 * controls. GetCustomUI walks the module's components and sorts them into commands, office menu,
 * quick access toolbar, tabs and contextual tabs. It writes each tree through the recursive
 * ProcessChildren, and IsRibbonSupported filters both steps by ribbon ID. While building, it fills
 * allRibbonControls and msoRibbonIds, which FindRibbonControl and the collection properties read
 * later. The host then calls ribbonLoaded_Callback, whose name the XML supplies, and that stores
 * the IRibbonUI.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Reflection;
using System.Xml;
using System.ComponentModel;
using System.IO;
using System.Text;
namespace ObroVik.MSO {
public partial class OBDELIXAddinModule : Component, Extensibility.IDTExtensibility2, ICustomTaskPaneConsumer, IRibbonExtensibility, IFormRegionStartup, System.Runtime.InteropServices.UCOMIConnectionPointContainer, System.Runtime.InteropServices.UCOMIEnumConnectionPoints {
	

	/// <summary>
	/// Removes pane instances whose stored key matches no open host window. The host's Windows
	/// collection is read once, and for every key each window is fetched by index and compared by
	/// the numeric value of its IUnknown pointer.
	/// </summary>
	private void FixUnusedPaneInfoPath(OBDELIXTaskPane pane) {
		int iCount;
		bool bFound;
		IntPtr iWindow;
		object oPane;
		object wins = null;
		// A single one-element argument array is reused for every Item call; only its value
		// changes per index.
		object[] args = new object[] {0};
		try {
			if (pane.IsConnected) {
				wins =  HostApplication.GetType().InvokeMember("Windows",  BindingFlags.GetProperty , null , HostApplication, null);
				iCount = Convert.ToInt32(wins.GetType().InvokeMember("Count", BindingFlags.GetProperty , null , wins, null));
				// Each entry in InstancesList is the pointer value recorded for a window; a key
				// that matches none of the iCount windows is treated as stale.
				foreach (long pnPane in pane.AsCTP.InstancesList) {
					bFound = false;
					iWindow = IntPtr.Zero;
					for (int i = 0; i < iCount; i++) {
						oPane = null;
						try {
							args[0] = i;
							oPane =  wins.GetType().InvokeMember("Item", BindingFlags.InvokeMethod , null , wins, args);
							// The pointer is used only as a number for identity. The finally block
							// releases it and the window object right after the comparison,
							// including on the break path.
							iWindow =  Marshal.GetIUnknownForObject(oPane);
							if (iWindow.ToInt64() == pnPane) {
								bFound = true;
								break;
							}
						}
						finally {
							if (iWindow != IntPtr.Zero) {
								Marshal.Release(iWindow);
							}
							if (oPane != null) {
								Globals.ReleaseComObject(oPane);
							}
						}
					}
					// Reached when the inner loop ran through all windows without a match, or when
					// iCount is 0, in which case every key is deleted.
					if (!bFound) {
						pane.DeleteByKey(pnPane);
					}
				}
			}
		}
		catch {
		}
		finally {
			// The Windows collection is released on every path; any exception during the walk is
			// swallowed, and deletions already made stay in effect.
			if (wins != null) {
				Globals.ReleaseComObject(wins);
			}
		}
	}

	/// <summary>
	/// Cleans up task pane instances when a host window changes: Outlook deletes the instance keyed
	/// by that window, Word delegates to FixUnusedPaneWord, and other hosts take no action.
	/// </summary>
	internal void SynchronizePanes(object outlookWindow) {
		long iHandle = 0;
		if (HostType == OBDELIXOfficeHostApp.ohaOutlook) {
			try {
				// The window's IUnknown pointer value is the key under which Outlook pane
				// instances are stored. The reference is released at once and only the number is
				// kept; if the call throws, iHandle stays 0 and nothing is released.
				iHandle =  Marshal.GetIUnknownForObject(outlookWindow).ToInt64();
			}
			finally {
				if (iHandle != 0) {
					Marshal.Release((IntPtr) iHandle);
				}
			}
		}
		foreach (OBDELIXTaskPane pane in this.TaskPanes) {
			// A pane is handled only when all bits of applicationType are set in SupportedApps;
			// for example, mask 5 with type 4 gives 5 & 4 = 4 and passes, while mask 2 gives 0 and
			// is skipped.
			if ((pane.SupportedApps & this.applicationType) == this.applicationType) {
				switch (HostType) {
					case OBDELIXOfficeHostApp.ohaOutlook:
						pane.DeleteByKey(iHandle);
						break;
					case OBDELIXOfficeHostApp.ohaWord:
						FixUnusedPaneWord(pane);
						break;
				}
			}
		}
	}

	/// <summary>
	/// The host hands over its task pane factory here. The factory is always stored, but panes are
	/// built only once startup has completed, using a host-specific window or setting.
	/// </summary>
	void ICustomTaskPaneConsumer.CTPFactoryAvailable(ICTPFactory CTPFactoryInst) {
		object activeExplorer = null;
		object wnd = null;
		ctpFactory = CTPFactoryInst;
		try {
			// Before startup completes, only the factory is kept; pane creation is left to later
			// code that reads ctpFactory.
			if (startupCompleteCounter > 0) {
				switch (HostType) {
					case OBDELIXOfficeHostApp.ohaWord:
						// Word reports its own taskbar setting, which is cached in
						// ShowWindowsInTaskbar before panes are added.
						ShowWindowsInTaskbar = Convert.ToBoolean(applicationObject.GetType().InvokeMember("ShowWindowsInTaskbar", BindingFlags.GetProperty , null , applicationObject, null));
						break;
					case OBDELIXOfficeHostApp.ohaOutlook:
						try {
							// A failure to get the active explorer is ignored; wnd then stays null
							// and panes are added without a window.
							activeExplorer =  applicationObject.GetType().InvokeMember("ActiveExplorer", BindingFlags.GetProperty , null , applicationObject, null);
						}
						catch {
						}
						if (activeExplorer != null) {
							wnd = activeExplorer;
						}
						break;
					case OBDELIXOfficeHostApp.ohaPowerPoint:
						// PowerPoint builds panes only on the first delivery; the early return
						// still runs the finally block, which keeps the flag true.
						if (this.ctpFactoryCreated == true) {
							return;
						}
						break;
				}
				// Only the Outlook branch supplies a window; Word, PowerPoint and other hosts pass
				// null.
				AddCustomTaskPanes(wnd, string.Empty);
			}
		}
		finally {
			// Set even when no panes were created or an exception escaped, so PowerPoint skips
			// creation on any later call.
			this.ctpFactoryCreated = true;
			if (wnd != null) {
				Globals.ReleaseComObject(wnd);
			}
		}
	}




	/// <summary>
	/// For Word, CTPFactoryAvailable sets this from the host property; elsewhere it keeps whatever
	/// value the field already holds.
	/// </summary>
	internal bool ShowWindowsInTaskbar {
		get {
			return this.showWindowsInTaskbar;
		}
		set {
			this.showWindowsInTaskbar = value;
		}
	}



	/// <summary>
	/// Forwards to the handler registered under "Microsoft Outlook Events"; returns null when there
	/// is none or it is of another type.
	/// </summary>
	object IFormRegionStartup.GetFormRegionStorage(string formRegionName, object item, int lcid, OBDELIXOlFormRegionMode formRegionMode, OBDELIXOlFormRegionSize formRegionSize) {
		try {
			OBDELIXOutlookAppEvents evt = this.evtByName["Microsoft Outlook Events"] as OBDELIXOutlookAppEvents;
			if (evt != null) {
				return evt.DoGetFormRegionStorage(formRegionName, item, lcid, formRegionMode, formRegionSize);
			}
		}
		finally {
			// The item is released once the handler returns or throws, so the handler must not
			// keep its own reference to it.
			if (item != null) {
				Globals.ReleaseComObject(item);
			}
		}
		return null;
	}

	/// <summary>
	/// Same forwarding as above; the form region object is released as soon as the handler
	/// finishes.
	/// </summary>
	void IFormRegionStartup.BeforeFormRegionShow(object formRegion) {
		try {
			OBDELIXOutlookAppEvents evt = this.evtByName["Microsoft Outlook Events"] as OBDELIXOutlookAppEvents;
			if (evt != null) {
				evt.DoBeforeFormRegionShow(formRegion);
			}
		}
		finally {
			if (formRegion != null) {
				Globals.ReleaseComObject(formRegion);
			}
		}
	}

	/// <summary>
	/// Unlike the storage and show calls, nothing is passed in that needs releasing here.
	/// </summary>
	object IFormRegionStartup.GetFormRegionManifest(string formRegionName, int lcid) {
		OBDELIXOutlookAppEvents evt = this.evtByName["Microsoft Outlook Events"] as OBDELIXOutlookAppEvents;
		if (evt != null) {
			return evt.DoGetFormRegionManifest(formRegionName, lcid);
		}
		return null;
	}

	object IFormRegionStartup.GetFormRegionIcon(string formRegionName, int lcid, OBDELIXOlFormRegionIcon icon) {
		OBDELIXOutlookAppEvents evt = this.evtByName["Microsoft Outlook Events"] as OBDELIXOutlookAppEvents;
		if (evt != null) {
			return evt.DoGetFormRegionIcon(formRegionName, lcid, icon);
		}
		return null;
	}

	/// <summary>
	/// The SortedList indexer returns null for an unknown id. Only non-command components with a
	/// non-empty Id are registered, and only while GetCustomUI runs.
	/// </summary>
	public object FindRibbonControl(string id) {
        return allRibbonControls[id];
	}

	/// <summary>
	/// Linear scan that returns the first control whose Tag matches, or null. Every stored value is
	/// cast, which holds because GetCustomUI stores only IADXRibbonComponent objects.
	/// </summary>
	public object FindRibbonControl(int tag) {
		object retval = null;
		foreach (object ctl in allRibbonControls.GetValueList()) {
			if (((IADXRibbonComponent) ctl).Tag == tag) {
				retval = ctl;
				break;
			}
		}
		return retval;
	}

	/// <summary>
	/// Produces the customUI XML for one ribbon ID in a MemoryStream. It first classifies all
	/// supported components, then writes the commands, then the ribbon in the order office menu,
	/// QAT, tabs, contextual tabs. It returns the XML after the before-load handler may change it.
	/// </summary>
	string IRibbonExtensibility.GetCustomUI(string RibbonID) {
		XmlTextWriter writer = null;
		string retval = string.Empty;
		try {
			writer = new XmlTextWriter(new MemoryStream(),  Encoding.ASCII);
			writer.Formatting = Formatting.Indented;
			writer.WriteStartElement("customUI");
			writer.WriteAttributeString("xmlns", "http://schemas.microsoft.com/office/2006/01/customui");
			// With a namespace set, the ProgID and the namespace are declared as prefixes so
			// controls can refer to shared ids.
			if (this.Namespace != string.Empty) {
				writer.WriteAttributeString("xmlns:default",  GetProgID());
				writer.WriteAttributeString("xmlns:shared", this.Namespace);
			}
			// These names must match the public callback methods at the end of this class, which
			// the host calls by name.
			writer.WriteAttributeString("onLoad", "ribbonLoaded_Callback");
            writer.WriteAttributeString("loadImage", "getImages_Callback");
			IADXRibbonComponent mainMenuBar = null;
			IADXRibbonComponent ribbonObj = null;
			IADXRibbonComponent qatObj = null;
			ArrayList tabsList = new ArrayList();
			ArrayList contextualTabsSrc = new ArrayList();
			ArrayList commandsList = new ArrayList();
			// An exception in the before-create handler is wrapped and reported, and building
			// continues.
			if (this.onRibbonBeforeCreate != null) {
				try {
					onRibbonBeforeCreate(this, RibbonID);
				}
				catch (Exception x) {
					DoError(this, OBDELIXExternalException.Wrap(x));
				}
			}
			if (this.obdelixComponents != null) {
				IComponent component;
				for (int i = 0; i < obdelixComponents.Components.Count; i++) {
					component = obdelixComponents.Components[i];
					if (component is IADXRibbonComponent) {
						ribbonObj = component as IADXRibbonComponent;
						// Every ribbon component gets the module reference, even when it is then
						// filtered out for this ribbon.
						ribbonObj.OBDELIXModule = this;
						if (IsRibbonSupported(RibbonID, ribbonObj.Ribbons)) {
							// Only one QAT and one office menu are kept; a later supported one
							// replaces an earlier one.
							if (ribbonObj is OBDELIXRibbonQuickAccessToolbar) {
								qatObj = ribbonObj;
							}
							else if (ribbonObj is OBDELIXRibbonOfficeMenu) {
								mainMenuBar = ribbonObj;
							}
							else if (ribbonObj is OBDELIXRibbonCommand) {
								// Commands go only to the commands element and, with an IdMso, to
								// msoRibbonIds; they are not registered by Id for
								// FindRibbonControl.
								commandsList.Add(ribbonObj);
								if (ribbonObj.IdMso != string.Empty) {
									this.msoRibbonIds.Add(ribbonObj);
								}
							}
							else {
								if (ribbonObj.Id != string.Empty) {
									// Keyed assignment, so a later component with the same Id
									// replaces the earlier entry.
									this.allRibbonControls[ribbonObj.Id] = ribbonObj;
								}
								if (ribbonObj.IdMso != string.Empty) {
									this.msoRibbonIds.Add(ribbonObj);
								}
								if (ribbonObj is OBDELIXRibbonTab) {
									if (ribbonObj.Context != string.Empty) {
										// At most 50 contextual tabs and 100 normal tabs are
										// collected; further ones are dropped without notice.
										if (contextualTabsSrc.Count < 50) {
											contextualTabsSrc.Add(ribbonObj);
										}
									}
									else {
										if (tabsList.Count < 100) {
											tabsList.Add(ribbonObj);
										}
									}
								}
							}
						}
					}
				}
			}
			// Each command is written flat with its attributes; the SortedList yields them in key
			// order, not insertion order.
			if (commandsList.Count > 0)	{
				writer.WriteStartElement("commands");
				string key;
				for (int i=0; i < commandsList.Count;i++) {
					ribbonObj = commandsList[i] as IADXRibbonComponent;
					writer.WriteStartElement(ribbonObj.XmlType);
					for (int j=0; j < ribbonObj.Attributes.Count; j++) {
						key = (string) ribbonObj.Attributes.GetKey(j);
						writer.WriteAttributeString(key, (string) ribbonObj.Attributes[key]);
					}
					writer.WriteEndElement();
				}
				writer.WriteEndElement();
			}
			// The ribbon element is written when any part exists. A QAT alone still produces it,
			// even though the QAT is written only with startFromScratch.
			if (mainMenuBar != null|| tabsList.Count > 0 || qatObj != null || contextualTabsSrc.Count > 0) {
				writer.WriteStartElement("ribbon");
				// StartFromScratch is a ribbon mask tested with the same rules as the components,
				// so it can differ per ribbon ID.
				bool bStartFromScratch = IsRibbonSupported(RibbonID, this.StartFromScratch);
				writer.WriteAttributeString("startFromScratch", bStartFromScratch ? "true" : "false");
				if (mainMenuBar != null) {
					ProcessChildren(writer, mainMenuBar, RibbonID);
				}
				if (qatObj != null) {
					if (bStartFromScratch) {
						ProcessChildren(writer, qatObj, RibbonID);
					}
				}
				if (tabsList.Count > 0) {
					writer.WriteStartElement("tabs");
					for (int i = 0; i < tabsList.Count; i++) {
						ribbonObj = tabsList[i] as IADXRibbonComponent;
						ProcessChildren(writer, ribbonObj, RibbonID);
					}
					writer.WriteEndElement();
				}
				if (contextualTabsSrc.Count > 0) {
					// Tabs are grouped by Context. The SortedList writes the tab sets in key
					// order, while the stored indexes keep each set's tabs in component order.
					SortedList contextualTabsList = new SortedList();
					for (int i = 0; i < contextualTabsSrc.Count; i++) {
						ribbonObj = contextualTabsSrc[i] as IADXRibbonComponent;
						if (!contextualTabsList.Contains(ribbonObj.Context)) {
							contextualTabsList[ribbonObj.Context] = new ArrayList();
						}
						(contextualTabsList[ribbonObj.Context] as ArrayList).Add(i);
					}
					writer.WriteStartElement("contextualTabs");
					ArrayList tabIndexes;
					int iLastSlash;
					foreach (string tabSetKey in contextualTabsList.GetKeyList()) {
						writer.WriteStartElement("tabSet");
						// iLastSlash holds the position of the first '.'. For key "X.Y.Z" it is 1,
						// and Substring(2, 5 - 1 - 1) gives "Y.Z"; a key without a dot is used
						// whole.
						iLastSlash = tabSetKey.IndexOf('.');
						if (iLastSlash > - 1) {
							writer.WriteAttributeString("idMso", tabSetKey.Substring(iLastSlash + 1, tabSetKey.Length - iLastSlash - 1));
						}
						else {
							writer.WriteAttributeString("idMso", tabSetKey);
						}
						tabIndexes = contextualTabsList[tabSetKey] as ArrayList;
						for (int i=0; i < tabIndexes.Count; i++) {
							ribbonObj = contextualTabsSrc[(int) tabIndexes[i]] as IADXRibbonComponent;
							ProcessChildren(writer, ribbonObj, RibbonID);
						}
						writer.WriteEndElement();
					}
					writer.WriteEndElement();
				}
				writer.WriteEndElement();
			}
			writer.WriteEndElement();
			// The writer must be flushed before reading the buffer; ToArray still works after the
			// MemoryStream is closed.
			writer.Flush();
			((MemoryStream)writer.BaseStream).Close();
			retval = Encoding.ASCII.GetString(((MemoryStream)writer.BaseStream).ToArray());
			// The handler can replace the XML through a.Xml. If it throws, retval keeps the
			// generated XML and the error is reported.
			if (this.onRibbonBeforeLoad != null) {
				try {
					OBDELIXRibbonBeforeLoadEventArgs a = new OBDELIXRibbonBeforeLoadEventArgs(RibbonID, retval);
					onRibbonBeforeLoad(this, a);
					retval = a.Xml;
				}
				catch (Exception x) {
					DoError(this, OBDELIXExternalException.Wrap(x));
				}
			}
		}
		catch (Exception ex) {
			DoError(this, ex);
		}
		finally {
			if (writer != null) {
				writer.Close();
			}
		}
		return retval;
	}

	/// <summary>
	/// Writes one component and, recursively, its supported children as nested XML elements.
	/// Returning early skips the element and its whole subtree.
	/// </summary>
	internal void ProcessChildren(XmlTextWriter xmlData, IADXRibbonComponent ribbonElement, string ribbonID) {
		string key;
		SortedList attrs;
		int iDialogBoxLauncherCount = 0;
		if (!IsRibbonSupported(ribbonID, ribbonElement.Ribbons)) {
			return;
		}
		if (!ribbonElement.IsValid) {
			return;
		}
		xmlData.WriteStartElement(ribbonElement.XmlType);
		if (ribbonElement is OBDELIXRibbonDialogBoxLauncher) {
			xmlData.WriteStartElement(ribbonElement.WrappedXmlType);
		}
		else if (ribbonElement is OBDELIXRibbonQuickAccessToolbar) {
			xmlData.WriteStartElement("sharedControls");
		}
		attrs = ribbonElement.Attributes;
		for (int j=0; j < attrs.Count; j++) {
			key = (string) attrs.GetKey(j);
			xmlData.WriteAttributeString(key, (string) attrs[key]);
		}
		// A split button writes its wrapped element, such as its inner button, as the first child,
		// ahead of the other controls.
		if (ribbonElement is OBDELIXRibbonSplitButton) {
			attrs = ribbonElement.WrappedAttributes;
			if (attrs != null) {
				if (attrs.Count > 0) {
					xmlData.WriteStartElement(ribbonElement.WrappedXmlType);
					for (int i=0; i < attrs.Count; i++) {
						key = (string) attrs.GetKey(i);
						xmlData.WriteAttributeString(key, (string) attrs[key]);
					}
					xmlData.WriteEndElement();
				}
			}
		}
		if (ribbonElement.Controls != null) {
			IADXRibbonComponent controlObj;
			bool bDynamicMenu = false;
			// A dynamic menu gets no child elements here. A static menu raises DoCreateMenu before
			// the loop, so the loop reads Controls as they stand after that handler.
			if (ribbonElement is OBDELIXRibbonMenu) {
				if ((ribbonElement as OBDELIXRibbonMenu).Dynamic) {
					bDynamicMenu = true;
				}
				else {
					OBDELIXRibbonOnCreateMenuEventArgs a = new OBDELIXRibbonOnCreateMenuEventArgs();
					ribbonElement.DoCreateMenu(a);
				}
			}
			if (!bDynamicMenu) {
				for (int i = 0; i < ribbonElement.Controls.Count; i++) {
					controlObj = ribbonElement.Controls[i];
					if (controlObj is OBDELIXRibbonDialogBoxLauncher) {
						// Only the first dialog box launcher among the siblings is written; later
						// ones are counted and dropped.
						if (iDialogBoxLauncherCount < 1) {
							ProcessChildren(xmlData, controlObj, ribbonID);
						}
						iDialogBoxLauncherCount = iDialogBoxLauncherCount + 1;
					}
					else {
						ProcessChildren(xmlData, controlObj, ribbonID);
					}
				}
			}
		}
		if (ribbonElement is OBDELIXRibbonDialogBoxLauncher || ribbonElement is OBDELIXRibbonQuickAccessToolbar) {
			xmlData.WriteEndElement();
		}
		xmlData.WriteEndElement();
	}

	/// <summary>
	/// Tests whether a component's ribbon mask covers the given ribbon ID. The names are checked in
	/// a fixed order and the first name that matches decides. The result is true only when every
	/// bit of that name's flag is set in ribbons, and an ID that matches no name gets false.
	/// </summary>
	private bool IsRibbonSupported(string ribbonID, OBDELIXRibbons ribbons) {
		// The "All" test accepts a result of 0, while every later name requires a result greater
		// than 0.
		if (Globals.IndexOfOBDELIXString(ribbonID, "All") == 0) {
			return true;
		}
		// Example: with ribbons = Mail_Read | Contact, an ID matching "Mail.Read" passes. If the
		// same ID also matched a later name, that later name would never be tested.
		if (Globals.IndexOfOBDELIXString(ribbonID, "Mail.Read") > 0) {
			if ((((int) OBDELIXRibbons.Mail_Read & (int)ribbons) != (int) OBDELIXRibbons.Mail_Read)) {
				return false;
			}
			return true;
		}
		if (Globals.IndexOfOBDELIXString(ribbonID, "Mail.Compose") > 0)	{
			if ((((int) OBDELIXRibbons.Mail_Compose & (int)ribbons) != (int) OBDELIXRibbons.Mail_Compose)) {
				return false;
			}
			return true;
		}
		if (Globals.IndexOfOBDELIXString(ribbonID, "MeetingRequest.Read") > 0) 	{
			if ((((int) OBDELIXRibbons.MeetingRequest_Read & (int)ribbons) != (int) OBDELIXRibbons.MeetingRequest_Read)) {
				return false;
			}
			return true;
		}
		if (Globals.IndexOfOBDELIXString(ribbonID, "MeetingRequest.Send") > 0) {
			if ((((int) OBDELIXRibbons.MeetingRequest_Send & (int)ribbons) != (int) OBDELIXRibbons.MeetingRequest_Send)) {
				return false;
			}
			return true;
		}
		if (Globals.IndexOfOBDELIXString(ribbonID, "Appointment") > 0) {
			if ((((int) OBDELIXRibbons.Appointment & (int)ribbons) != (int) OBDELIXRibbons.Appointment)) {
				return false;
			}
			return true;
		}
		if (Globals.IndexOfOBDELIXString(ribbonID, "Contact") > 0) {
			if ((((int) OBDELIXRibbons.Contact & (int)ribbons) != (int) OBDELIXRibbons.Contact)) {
				return false;
			}
			return true;
		}
		if (Globals.IndexOfOBDELIXString(ribbonID, "Journal") > 0) {
			if ((((int) OBDELIXRibbons.Journal & (int)ribbons) != (int) OBDELIXRibbons.Journal)) {
				return false;
			}
			return true;
		}
		if (Globals.IndexOfOBDELIXString(ribbonID, "Task") > 0) {
			if ((((int) OBDELIXRibbons.Task & (int)ribbons) != (int) OBDELIXRibbons.Task)) {
				return false;
			}
			return true;
		}
		if (Globals.IndexOfOBDELIXString(ribbonID, "DistributionList") > 0) {
			if ((((int) OBDELIXRibbons.DistributionList & (int)ribbons) != (int) OBDELIXRibbons.DistributionList)) {
				return false;
			}
			return true;
		}
		if (Globals.IndexOfOBDELIXString(ribbonID, "Report") > 0) {
			if ((((int) OBDELIXRibbons.Report & (int)ribbons) != (int) OBDELIXRibbons.Report)) {
				return false;
			}
			return true;
		}
		if (Globals.IndexOfOBDELIXString(ribbonID, "Resend") > 0) {
			if ((((int) OBDELIXRibbons.Resend & (int)ribbons) != (int) OBDELIXRibbons.Resend)) {
				return false;
			}
			return true;
		}
		if (Globals.IndexOfOBDELIXString(ribbonID, "Response.Read") > 0) {
			if ((((int) OBDELIXRibbons.Response_Read & (int)ribbons) != (int) OBDELIXRibbons.Response_Read)) {
				return false;
			}
			return true;
		}
		if (Globals.IndexOfOBDELIXString(ribbonID, "Response.Compose") > 0) {
			if ((((int) OBDELIXRibbons.Response_Compose & (int)ribbons) != (int) OBDELIXRibbons.Response_Compose)) {
				return false;
			}
			return true;
		}
		if (Globals.IndexOfOBDELIXString(ribbonID, "Response.CounterPropose") > 0) {
			if ((((int) OBDELIXRibbons.Response_CounterPropose & (int)ribbons) != (int) OBDELIXRibbons.Response_CounterPropose)) {
				return false;
			}
			return true;
		}
		if (Globals.IndexOfOBDELIXString(ribbonID, "RSS") > 0) {
			if ((((int) OBDELIXRibbons.RSS & (int)ribbons) != (int) OBDELIXRibbons.RSS)) {
				return false;
			}
			return true;
		}
		if (Globals.IndexOfOBDELIXString(ribbonID, "Post.Read") > 0) {
			if ((((int) OBDELIXRibbons.Post_Read & (int)ribbons) != (int) OBDELIXRibbons.Post_Read)) {
				return false;
			}
			return true;
		}
		if (Globals.IndexOfOBDELIXString(ribbonID, "Post.Compose") > 0) {
			if ((((int) OBDELIXRibbons.Post_Compose & (int)ribbons) != (int) OBDELIXRibbons.Post_Compose)) {
				return false;
			}
			return true;
		}
		if (Globals.IndexOfOBDELIXString(ribbonID, "Sharing.Read") > 0) {
			if ((((int) OBDELIXRibbons.Sharing_Read & (int)ribbons) != (int) OBDELIXRibbons.Sharing_Read)) {
				return false;
			}
			return true;
		}
		if (Globals.IndexOfOBDELIXString(ribbonID, "Sharing.Compose") > 0) {
			if ((((int) OBDELIXRibbons.Sharing_Compose & (int)ribbons) != (int) OBDELIXRibbons.Sharing_Compose)) {
				return false;
			}
			return true;
		}
        if (Globals.IndexOfOBDELIXString(ribbonID, "Access.Database") > 0) {
			if ((((int) OBDELIXRibbons.Access_Database & (int)ribbons) != (int) OBDELIXRibbons.Access_Database)) {
				return false;
			}
			return true;
		}
        if (Globals.IndexOfOBDELIXString(ribbonID, "Excel.Workbook") > 0) {
			if ((((int) OBDELIXRibbons.Excel_Workbook & (int)ribbons) != (int) OBDELIXRibbons.Excel_Workbook)) {
				return false;
			}
			return true;
		}
        if (Globals.IndexOfOBDELIXString(ribbonID, "PowerPoint.Presentation") > 0) {
			if ((((int) OBDELIXRibbons.PowerPoint_Presentation & (int) ribbons) != (int) OBDELIXRibbons.PowerPoint_Presentation)) {
				return false;
			}
			return true;
		}
        if (Globals.IndexOfOBDELIXString(ribbonID, "Word.Document") > 0) {
			if ((((int) OBDELIXRibbons.Word_Document & (int) ribbons) != (int) OBDELIXRibbons.Word_Document)) {
				return false;
			}
			return true;
		}
		return false;
	}

	/// <summary>
	/// Null until the host calls ribbonLoaded_Callback.
	/// </summary>
	internal IRibbonUI RibbonUI {
		get {
			return this.ribbonUI;
		}
	}

	/// <summary>
	/// Calls the matching CommandBars method for a built-in control by late binding. This and the
	/// similar methods below act only when IndexOfOBDELIXString of hostVersion and "12." returns 0
	/// and CommandBarsObj is non-null.
	/// </summary>
	public object GetRibbonControlImage(string idMso, int width, int height) {
	    object cb = CommandBarsObj;
		if (Globals.IndexOfOBDELIXString(hostVersion, "12.") == 0 && cb != null) {
			try {
				return cb.GetType().InvokeMember("GetImageMso",  BindingFlags.InvokeMethod, null, cb, new object[] {(object) idMso, (object) width, (object) height});
			}
			catch (Exception ex){
				// Errors are reported and the default is returned: null here, false or an empty
				// string in the methods below.
				DoError(this, ex);
			}
		}
		return null;
	}

	/// <summary>
	/// Does nothing outside the version and CommandBars condition, and reports any failure of the
	/// call.
	/// </summary>
	public void RibbonControlExecute(string idMso) {
	    object cb = CommandBarsObj;
		if (Globals.IndexOfOBDELIXString(hostVersion,"12.") == 0 && cb != null) {
			try {
				cb.GetType().InvokeMember("ExecuteMso", BindingFlags.InvokeMethod , null , cb, new object[] {(object)idMso});
			}
			catch (Exception ex){
                DoError(this, ex);
			}
		}
	}

	/// <summary>
	/// A false result can mean disabled, an unmatched version or a failed call; callers cannot tell
	/// these apart.
	/// </summary>
	public bool GetRibbonControlEnabled(string idMso) {
	    object cb = CommandBarsObj;
		if (Globals.IndexOfOBDELIXString(hostVersion,"12.") == 0 && cb != null) {
			try {
				return Convert.ToBoolean(cb.GetType().InvokeMember("GetEnabledMso", BindingFlags.InvokeMethod , null , cb, new object[] {(object)idMso}));
			}
			catch (Exception ex){
                DoError(this, ex);
			}
		}
		return false;
	}

	/// <summary>
	/// Returns an empty string in the same cases where the boolean methods return false.
	/// </summary>
	public string GetRibbonControlCaption(string idMso) {
	    object cb = CommandBarsObj;
		if (Globals.IndexOfOBDELIXString(hostVersion,"12.") == 0 && cb != null) {
			try {
				return Convert.ToString( cb.GetType().InvokeMember("GetLabelMso",  BindingFlags.InvokeMethod, null , cb, new object[] {(object)idMso}));
			}
			catch (Exception ex){
                DoError(this, ex);
			}
		}
		return string.Empty;
	}

	public bool GetRibbonControlPressed(string idMso) {
	    object cb = CommandBarsObj;
		if (Globals.IndexOfOBDELIXString(hostVersion,"12.") == 0 && cb != null) {
			try {
				return Convert.ToBoolean(cb.GetType().InvokeMember("GetPressedMso",BindingFlags.InvokeMethod , null , cb, new object[] {(object)idMso}));
			}
			catch (Exception ex){
                DoError(this, ex);
			}
		}
		return false;
	}

	public string GetRibbonControlScreentip(string idMso) {
	    object cb = CommandBarsObj;
		if (Globals.IndexOfOBDELIXString(hostVersion,"12.") == 0 && cb != null) {
			try {
				return Convert.ToString( cb.GetType().InvokeMember("GetScreentipMso", BindingFlags.InvokeMethod , null , cb, new object[] {(object)idMso}));
			}
			catch (Exception ex){
                DoError(this, ex);
			}
		}
		return string.Empty;
	}

	public string GetRibbonControlSupertip(string idMso) {
	    object cb = CommandBarsObj;
		if (Globals.IndexOfOBDELIXString(hostVersion,"12.") == 0 && cb != null) {
			try {
				return Convert.ToString( cb.GetType().InvokeMember("GetSupertipMso",  BindingFlags.InvokeMethod, null , cb, new object[] {(object)idMso}));
			}
			catch (Exception ex){
                DoError(this, ex);
			}
		}
		return string.Empty;
	}

	public bool GetRibbonControlVisible(string idMso) {
	    object cb = CommandBarsObj;
		if (Globals.IndexOfOBDELIXString(hostVersion,"12.") == 0 && cb != null) {
			try {
				return Convert.ToBoolean(cb.GetType().InvokeMember("GetVisibleMso", BindingFlags.InvokeMethod , null , cb, new object[] {(object)idMso}));
			}
			catch (Exception ex){
                DoError(this, ex);
			}
		}
		return false;
	}

	/// <summary>
	/// Returns the live list that GetCustomUI fills, not a copy.
	/// </summary>
	internal SortedList RibbonControlsCollection {
		get {
			return this.allRibbonControls;
		}
	}

	/// <summary>
	/// Lists components with a non-empty IdMso, added on each GetCustomUI call.
	/// </summary>
	internal ArrayList MsoRibbonControlsCollection {
		get {
			return this.msoRibbonIds;
		}
	}

	/// <summary>
	/// Releases the previously stored IRibbonUI before replacing it, then raises the loaded event;
	/// handler errors are wrapped and reported.
	/// </summary>
	public void ribbonLoaded_Callback(IRibbonUI ribbon) {
		if (this.ribbonUI != null) {
			Globals.ReleaseComObject(this.ribbonUI);
		}
		this.ribbonUI = ribbon;
		if (this.onRibbonLoaded != null) {
			try {
				onRibbonLoaded(this, ribbon);
			}
			catch (Exception x) {
				DoError(this, OBDELIXExternalException.Wrap(x));
			}
		}
	}

	/// <summary>
	/// The customUI XML names this method in its loadImage attribute; it returns null for every
	/// image name.
	/// </summary>
	public IPictureDisp getImages_Callback(string imageName) {
		return null;
	}
}
}
