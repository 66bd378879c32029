/*
 * Handles the add-in's COM and Office registration, install and uninstall steps, a hidden message
 * window, and the Word application event sink. OBDELIXRegister and OBDELIXUnregister fix up the
 * class's CLSID entries, then create a throwaway module instance that writes or deletes the
 * per-host add-in keys under HKCU and, when allowed, HKLM. DoAfterInstall, DoBeforeUninstall and
 * DoBeforeRollback take installer context parameters; the first registers the core library and the
 * add-in assembly, and the other two both run RemoveLibrary. InternalMessaging turns posted window
 * messages into ribbon invalidation, shortcut execution, task pane refresh and colour scheme
 * updates on the owning module. WordApplicationEvents_BaseLogic advises a COM connection point and
 * routes document events to the matching document modules and to an optional events object.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Runtime.InteropServices;

using System.IO;
using Microsoft.Win32;

using System.Security.Permissions;
using System.Collections;
using System.Reflection;
using System.Configuration.Install;
using System.Collections.Generic;

using Extensibility;
using System.Diagnostics;
using System.Windows.Forms;

namespace ObroVik.MSO
{
	#region OBDELIXAddinModule

	/// <summary>
	/// Represents the controller object for your add-in. 
	/// </summary>
	public partial class OBDELIXAddinModule : Component, Extensibility.IDTExtensibility2, ICustomTaskPaneConsumer, IRibbonExtensibility, IFormRegionStartup
		, System.Runtime.InteropServices.UCOMIConnectionPointContainer
		, System.Runtime.InteropServices.UCOMIEnumConnectionPoints
	{
	#region WndProc
		/// <exclude />
		internal class InternalMessaging : System.Windows.Forms.NativeWindow, IDisposable
		{
			private const int WM_KEYDOWN = 0x0100;
			private const int WM_USER = 0x0400;
			private const int WM_MSO_INVALIDATE_MESSAGE = 1224;
			private const int WM_MSO_INVALIDATE_MESSAGE_CONTROL = 1324;
			private const int WM_MSO_INVALIDATE_MESSAGE_TASKPANE = 1424;

			private OBDELIXAddinModule module;
			private bool disposed = false;

			/// <summary>
			/// The handle is created at once from a CreateParams carrying only the caption, so the
			/// window can receive posted messages as soon as the constructor returns.
			/// </summary>
			public InternalMessaging(string caption, OBDELIXAddinModule module)
			{
				this.module = module;

				System.Windows.Forms.CreateParams cp = new System.Windows.Forms.CreateParams();
				cp.Caption = caption;

				this.CreateHandle(cp);
			}

			public void Dispose()
            {
                this.Dispose(true);
                GC.SuppressFinalize(this);
            }
			
			/// <summary>
			/// The handle is destroyed whether disposing is true or false, so the finalizer path
			/// also releases the native window; a second call does nothing because of the disposed
			/// flag.
			/// </summary>
			private void Dispose(bool disposing)
            {
                if (!this.disposed)
                {
                    if (!this.Handle.Equals(System.IntPtr.Zero))
                    {
                        this.DestroyHandle();
                    }
                }
				this.disposed = true;
			}

			~InternalMessaging()
			{
                Dispose(false);    
            }
			
			/// <summary>
			/// Every branch runs inside a try whose catch swallows all exceptions, and base.WndProc
			/// runs in finally, so default processing happens for every message, including ones
			/// that failed.
			/// </summary>
			protected override void WndProc(ref System.Windows.Forms.Message m)
			{
				try
				{
					if (m.Msg == WM_KEYDOWN)
					{
						// WParam is used as an index into the sorted key list of shortcuts, not as
						// a virtual key code; an index out of range throws, and the outer catch
						// absorbs it.
						int wParam = ((IntPtr)m.WParam).ToInt32();
						SortedList list = module.GetControlShortcutList();
						object obj = list[list.GetKeyList()[wParam]];
						if (obj is OBDELIXCommandBarButton)
						{
							OBDELIXCommandBarButton btn = obj as OBDELIXCommandBarButton;
							if (btn.Enabled && btn._IsConnected)
							{
								bool toExecute = true;
								
								// When the button's own shortcut text differs from the key at that
								// index, the click is allowed only if the button is visible and
								// its parent bar is enabled, visible and not a popup; a matching
								// text always runs it.
								if (!Globals.CompareOBDELIXStrings(btn._ShortcutText, (string)list.GetKeyList()[wParam]))
								{
									toExecute = false;
									ICommandBarControl cmdbar = btn.ControlObj as ICommandBarControl;
									if (cmdbar.Parent.Type != OBDELIXMsoBarType.obdelixMsoBarTypePopup
										&& cmdbar.Parent.Enabled && cmdbar.Parent.Visible &&  cmdbar.Visible)
										toExecute = true;
								}
								
								if (toExecute)
									btn.DoClick();
							}
						}
						else if (obj is OBDELIXKeyboardShortcut)
						{
							(obj as OBDELIXKeyboardShortcut).DoAction();
						}
					}

					else
						if (m.Msg == WM_MSO_INVALIDATE_MESSAGE)
					{
						lock (this)
						{
							if(module.RibbonUI != null)
								module.RibbonUI.Invalidate();
						}
					}

					else
						if (m.Msg == WM_MSO_INVALIDATE_MESSAGE_CONTROL)
					{
						lock (this)
						{
							if(module.RibbonUI != null)
							{
								// WParam carries a pointer to an unmanaged string holding the
								// control id; it is read and then freed here, so the poster hands
								// ownership of that memory to this window.
								string controlId = Marshal.PtrToStringAuto(m.WParam);
								module.RibbonUI.InvalidateControl(controlId);
								Marshal.FreeHGlobal(m.WParam);
							}
						}
					}

					else
						if (m.Msg == WM_MSO_INVALIDATE_MESSAGE_TASKPANE)
					{
						// A null argument and an empty string are passed to AddCustomTaskPanes;
						// what they select is decided in that method.
						lock (this)
							module.AddCustomTaskPanes(null, string.Empty);
					}

					else
						if (m.Msg == module.WM_MSO_BROADCASTCHANGE)
					{
						// If the Office Common key cannot be opened, theme stays 0 and falls
						// through to Unknown in the switch.
						int theme = 0;
						OfficeColorScheme mso_CS_new = OfficeColorScheme.Unknown;

						using (OBDELIXRegistry reg = OBDELIXRegistry.CurrentUser.OpenKey(@"Software\Microsoft\Office\12.0\Common", false))
							if (reg.CurrentKey != null)
								theme = (Int32) reg.CurrentKey.GetValue("Theme", 0);
						
						// Registry Theme values map 1 to Blue, 2 to Silver and 3 to Black; any
						// other value, for example 0 or 4, gives Unknown.
						switch(theme)
						{
							case 1: 
								mso_CS_new = OfficeColorScheme.Blue;
								break;
							case 2: 
								mso_CS_new = OfficeColorScheme.Silver;
								break;
							case 3: 
								mso_CS_new = OfficeColorScheme.Black;
								break;
							default: 
								mso_CS_new = OfficeColorScheme.Unknown;
								break;
						}

						// The field is set before the change handler runs, so handlers that read
						// msoColorScheme already see the new value.
						module.msoColorScheme = mso_CS_new;
						module.DoOfficeColorSchemeChanged(mso_CS_new);
					}

					else
						if (m.Msg > WM_USER)
					{
						lock (this)
							module.DoOnSendMessage(this, m);
					}
				}
				catch {}
				finally
				{
					base.WndProc(ref m);
				}
			}
		}

        [ClassInterface(ClassInterfaceType.None)] 
		public abstract partial class WordApplicationEvents_BaseLogic : IDisposable 
		{
			private UCOMIConnectionPoint m_oConnectionPoint; 
			private int m_Cookie;
			private OBDELIXAddinModule owner;

			protected abstract string GetGUID();
			
			private bool disposed = false;
			protected OBDELIXWordAppEvents events = null;
			private bool beforeDeleteOccured = false;

			public WordApplicationEvents_BaseLogic(OBDELIXAddinModule owner)
			{
				this.m_oConnectionPoint = null; 
				this.m_Cookie = 0;	
				this.owner = owner;
			}

			/// <summary>
			/// Only the connection point reference is released here; it does not call Unadvise, so
			/// RemoveConnection should run first for the advise to be undone.
			/// </summary>
			public void Dispose()
			{
				if (!this.disposed)
				{
					this.disposed = true;
					
					if (this.m_oConnectionPoint != null)
						Globals.ReleaseComObject(this.m_oConnectionPoint);
				}
				GC.SuppressFinalize(this);
			}

			internal OBDELIXAddinModule Owner
			{
				get
				{
					return this.owner;
				}
			}

			/// <summary>
			/// Returns false without changes when a cookie is already held, so a second ConnectTo
			/// on a live sink is ignored. On success it calls DoStartup on the events object before
			/// returning.
			/// </summary>
			internal bool ConnectTo(object app, object events)
			{
				if (this.m_Cookie != 0) 
					return false;

				// The events object is stored before the lock, so it is kept even when the
				// connection attempt below fails.
				if (events is OBDELIXWordAppEvents)
					this.events = events as OBDELIXWordAppEvents;

				lock(this)
				{
					try 
					{ 
						// GetGUID must return a string that the Guid constructor accepts; a bad
						// format throws inside the try and makes ConnectTo return false.
						Guid IID_ApplicationEvents4 = new Guid(GetGUID()); 

						// The host object must implement IConnectionPointContainer; a failed cast
						// is caught and reported as false.
						UCOMIConnectionPointContainer oConnPtContainer = (UCOMIConnectionPointContainer) app; 
						oConnPtContainer.FindConnectionPoint(ref IID_ApplicationEvents4, out this.m_oConnectionPoint);
						if(this.m_oConnectionPoint != null)
							this.m_oConnectionPoint.Advise(this, out this.m_Cookie); 
						
						oConnPtContainer = null;
					} 
					catch
					{ 
						return false; 
					}     
				}
				// The result depends on the cookie being positive; when no connection point was
				// found, the cookie stays 0 and the method returns false.
				if (this.m_Cookie > 0 && this.events != null)
					this.events.DoStartup();

				return this.m_Cookie > 0;
			}

			/// <summary>
			/// The finally block clears the cookie and the connection point even when Unadvise
			/// throws or the early return is taken, so a later ConnectTo can always try again.
			/// </summary>
			internal void RemoveConnection()
			{
				lock(this)
				{
					try 
					{ 
						if (this.m_Cookie == 0) 
							return; 
						if (this.m_oConnectionPoint != null)
						{ 
							this.m_oConnectionPoint.Unadvise(this.m_Cookie); 
							Globals.ReleaseComObject(this.m_oConnectionPoint); 
						}
					} 
					catch {} 
					finally  
					{ 
						this.m_Cookie = 0; 
						this.m_oConnectionPoint = null;
					}
				}
			}

			/// <summary>
			/// The document COM reference is released after the controls and the events object have
			/// used it, so neither may keep it past this call; DoNewDocument follows the same
			/// order.
			/// </summary>
			internal void DoDocumentOpen(object doc)
			{
				this.DoConnectToControls(doc, DocumentActivateType.atOpen);
				if (this.events != null)
					this.events.DoDocumentOpen(doc);
				Globals.ReleaseComObject(doc);
			}

			internal void DoNewDocument(object doc)
			{
				this.DoConnectToControls(doc, DocumentActivateType.atNew);
				if (this.events != null)
					this.events.DoNewDocument(doc);
				Globals.ReleaseComObject(doc);
			}

			/// <summary>
			/// beforeDeleteOccured is set by DoDocumentBeforeClose and consumed here on the next
			/// change, so the taskbar setting is read and the panes resynchronised once after each
			/// close.
			/// </summary>
			internal void DoDocumentChange()
			{
				if (this.events != null)
					this.events.DoDocumentChange();
				if (this.beforeDeleteOccured)
				{
					this.beforeDeleteOccured = false;
					if (this.owner.CTPFactory != null)
					{
                        // ShowWindowsInTaskbar is read through late-bound reflection on the host
                        // application and converted with Convert.ToBoolean before SynchronizePanes
                        // runs.
                        this.owner.ShowWindowsInTaskbar = Convert.ToBoolean(this.owner.HostApplication.GetType().InvokeMember("ShowWindowsInTaskbar", BindingFlags.GetProperty, null, this.owner.HostApplication, null)); 
                        this.owner.SynchronizePanes(null);
					}
				}
			}
			
			/// <summary>
			/// The events object gets the first chance to set cancel; module cleanup runs only if
			/// it left cancel false.
			/// </summary>
			internal void DoDocumentBeforeClose(object document, ref bool cancel)
			{
				object modDocument = null;
				string ndocument = String.Empty;
				string openappsdocument = String.Empty;
				OBDELIXWordDocumentModule mod = null;

				// Set before the events call, so a following DoDocumentChange resynchronises panes
				// even when the close is cancelled.
				this.beforeDeleteOccured = true;
				if (this.events != null)
					this.events.DoDocumentBeforeClose(document, ref cancel);

				if (!cancel)
				{
					try
					{
						// Matching runs only when the host reports Visible as true; document
						// modules are compared by the FullName of their document against the
						// closing one.
						if (document != null && Convert.ToBoolean(this.owner.HostApplication.GetType().InvokeMember("Visible", BindingFlags.GetProperty, null, this.owner.HostApplication, null)))
						{
							openappsdocument = Convert.ToString(document.GetType().InvokeMember("FullName", BindingFlags.GetProperty, null, document, null));
							foreach (OBDELIXAddinAdditionalModuleItem item in this.owner.Modules)
							{
								if (item.Module is OBDELIXWordDocumentModule)
								{
									mod = item.Module as OBDELIXWordDocumentModule;
									if (mod.IsConnected)
									{
										modDocument = mod.DocumentObj;
										ndocument = Convert.ToString(modDocument.GetType().InvokeMember("FullName", BindingFlags.GetProperty, null, modDocument, null));
										// Only the first connected document module whose FullName
										// matches is closed and disconnected; the break stops the
										// search there.
										if (Globals.CompareOBDELIXStrings(ndocument, openappsdocument))
										{
											mod.DoClose();
											mod.RemoveConnection();
											break;
										}
									}
								}
							}
						}
					}
					catch {}
				}
				// The document reference is released on every path, whether or not cancel was set
				// or matching failed.
				Globals.ReleaseComObject(document);
			}

			/// <summary>
			/// Uses the same FullName matching as DoDocumentBeforeClose but calls DoSync on the
			/// first match; the events object is notified afterwards even if matching threw.
			/// </summary>
			internal void DoDocumentSync(object document, OBDELIXSyncEventType syncEventType)
			{
				object modDocument = null;
				string ndocument = String.Empty;
				string openappsdocument = String.Empty;
				OBDELIXWordDocumentModule mod = null;

				try
				{
					if (document != null && Convert.ToBoolean(this.owner.HostApplication.GetType().InvokeMember("Visible", BindingFlags.GetProperty, null, this.owner.HostApplication, null)))
					{
						openappsdocument = Convert.ToString(document.GetType().InvokeMember("FullName", BindingFlags.GetProperty, null, document, null));
						foreach (OBDELIXAddinAdditionalModuleItem item in this.owner.Modules)
						{
							if (item.Module is OBDELIXWordDocumentModule)
							{
								mod = item.Module as OBDELIXWordDocumentModule;
								if (mod.IsConnected)
								{
									modDocument = mod.DocumentObj;
									ndocument = Convert.ToString(modDocument.GetType().InvokeMember("FullName", BindingFlags.GetProperty, null, modDocument, null));
									if (Globals.CompareOBDELIXStrings(ndocument, openappsdocument))
									{
										mod.DoSync(syncEventType);
										break;
									}
								}
							}
						}
					}
				}
				catch {}

				if (this.events != null)
					this.events.DoDocumentSync(document, syncEventType);			
				Globals.ReleaseComObject(document);
			}
		}

        /// <exclude />
        public static OBDELIXAddinModule CurrentInstance = null;
        #endregion WndProc

		/// <exclude />
		internal void AddinRegister(string pID, Type t, bool isFromVS, bool adminRegistration)
		{		
			OBDELIXRegistry key = null;

			bool result = false;
			object obj = null;

            for (int aidx = 1; aidx <= 1024; aidx *= 2)
            {
                if (((int)SupportedApps & aidx) == aidx && Globals.IsHostAppInstalled((OBDELIXOfficeHostApp) aidx))
                {
					// When alerts are on and the call is not from Visual Studio, the loop repeats
					// a warning until GetActiveObject finds no running instance of that host, so
					// registration waits for the user to close it.
					if (this.DisplayAlerts && !isFromVS)
					{
						string progID = Consts.obdelixOfficeProgIDs[Globals.IndexOfApp((OBDELIXOfficeHostApp) aidx)];
						do
						{
							result = true;
							obj = null;
							try 
							{
								obj = System.Runtime.InteropServices.Marshal.GetActiveObject(progID);
							}
							catch {}
							if (obj != null)
							{
								result = false;
								Globals.ReleaseComObject(obj);
								System.Windows.Forms.MessageBox.Show("You have " + Consts.obdelixOfficeAppNames[Globals.IndexOfApp((OBDELIXOfficeHostApp) aidx)] + " running at the moment. Please close the application.", this.AddinName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
							}
						}
						while (!result);
					}

                    try
                    {
                        // The key path comes from GetRegKey for this host and ProgID; CreateKey is
                        // expected to give a null CurrentKey when it cannot open, which skips the
                        // writes.
                        using (key = OBDELIXRegistry.CurrentUser.CreateKey(this.GetRegKey((OBDELIXOfficeHostApp) aidx, pID)))
                        {
                            if (key.CurrentKey != null)
                            {
                                // An empty AddinName falls back to the module's type name as the
                                // FriendlyName.
                                key.CurrentKey.SetValue("FriendlyName", AddinName != string.Empty ? AddinName : this.GetType().Name);
                                key.CurrentKey.SetValue("Description", Description);
                                key.CurrentKey.SetValue("CommandLineSafe", 0);
								key.CurrentKey.SetValue("OBDELIXStartMode", Consts.obdelixStartModeNames[0]);
                                key.CurrentKey.SetValue("LoadBehavior", (int) LoadBehavior);
                            }
                        }

                        if (RegisterForAllUsers)
                        {
                            // HKLM is written only when both RegisterForAllUsers and
                            // adminRegistration are true. The HKCU key is always written, and
                            // OBDELIXStartMode is written only there.
                            if (adminRegistration)
                            {
                                using (key = OBDELIXRegistry.LocalMachine.CreateKey(this.GetRegKey((OBDELIXOfficeHostApp) aidx, pID)))
                                {
                                    if (key.CurrentKey != null)
                                    {
                                        key.CurrentKey.SetValue("FriendlyName", AddinName != string.Empty ? AddinName : this.GetType().Name);
                                        key.CurrentKey.SetValue("Description", Description);
                                        key.CurrentKey.SetValue("CommandLineSafe", 0);
                                        key.CurrentKey.SetValue("LoadBehavior", (int) LoadBehavior);
                                    }
                                }
                            }
                        }
                    }
                    catch {}
                }
            }
        }

		/// <exclude />
		public void UnmanagedCallToRegisterClass(bool mode)
		{
            if (mode)
                OBDELIXRegister(this.GetType());
            else
                OBDELIXUnregister(this.GetType());
        }
        
        /// <exclude />
		public static void OBDELIXRegister(Type t)
		{
			// Fixes the InprocServer32 entries of the class, then writes the Office add-in keys
			// through a temporary instance of the type.
			string pID = String.Empty;
			bool currentUserKeyNotFound = false;
			
			// The per-user Classes CLSID key is tried first; if it is missing the method falls
			// back to HKCR and records that, which later decides the process-name check and
			// whether HKLM is written.
			OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.OpenKey("Software\\Classes\\CLSID\\" + t.GUID.ToString("B"), true);
			if (key.CurrentKey == null)
			{
				currentUserKeyNotFound = true;
				key = OBDELIXRegistry.ClassesRoot.OpenKey("CLSID\\" + t.GUID.ToString("B"), true);
			}

			if (key.CurrentKey != null)
			{
				try
				{
					using (OBDELIXRegistry regKey = OBDELIXRegistry.OpenSubKey(key, "InprocServer32", true))
					{
						if (regKey.CurrentKey != null)
						{
							bool shimFound = false;
							string currentPath = string.Empty;

							currentPath = Convert.ToString(regKey.CurrentKey.GetValue("CodeBase", String.Empty));
							if (currentPath == string.Empty) currentPath = t.Assembly.CodeBase;
							currentPath = currentPath.Replace("file:///", string.Empty);
							currentPath = Path.GetDirectoryName(currentPath);

							// use adxloader.dll or adxloader.Assembly_Name.dll
							string newPath = Path.Combine(currentPath, "adxloader.dll");
							// Two loader file names are tried in the assembly's folder:
							// adxloader.dll first, then adxloader. followed by the assembly name
							// and .dll.
							shimFound = File.Exists(newPath);
							if (!shimFound)
							{
								newPath = Path.Combine(currentPath, "adxloader." + t.Assembly.GetName().Name + ".dll" );
								shimFound = File.Exists(newPath);
							}

							if (shimFound)
							{
								// With a loader found, the server's default value points to the
								// loader and the Assembly value names the assembly for it to load.
								regKey.CurrentKey.SetValue(String.Empty, newPath);

								string PublicKeyToken = string.Empty;
								// Each token byte becomes two uppercase hex digits, so bytes 0x0A
								// and 0xFF give 0AFF; an unsigned assembly gets no token and only
								// its name is written.
								byte[] bytes = t.Assembly.GetName().GetPublicKeyToken();
								if (bytes != null) 
									for(int i=0; i < bytes.GetLength(0); i++) 
										PublicKeyToken += String.Format("{0:X2}",bytes[i]);

								if (PublicKeyToken != string.Empty) 
									regKey.CurrentKey.SetValue("Assembly", t.Assembly.GetName().Name + ", PublicKeyToken=" + PublicKeyToken);
								else 
									regKey.CurrentKey.SetValue("Assembly", t.Assembly.GetName().Name);

								regKey.CurrentKey.DeleteSubKey(t.Assembly.GetName().Version.ToString(4), false);
								key.CurrentKey.SetValue("", "{4BA250A6-8BCA-46A6-982A-F340081187C3}");
							}
							else
							{
								// Without a loader, a bare mscoree.dll default value is replaced
								// by the full path in the system folder; any other value is left
								// as it is.
								string infPath = Convert.ToString(regKey.CurrentKey.GetValue(String.Empty, string.Empty));
								if (Globals.CompareOBDELIXStrings(infPath, "mscoree.dll"))
									regKey.CurrentKey.SetValue(String.Empty, Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "mscoree.dll"));
							}
						}
					}
				}
				finally
				{
					key.CurrentKey.Close();
				}
			}
			
			string sProcessName = string.Empty;
			if (currentUserKeyNotFound) 
				sProcessName = System.Diagnostics.Process.GetCurrentProcess().MainModule.ModuleName;
			
			// Since && binds tighter than ||, the add-in keys are written when the per-user key
			// was found, or when the process name contains none of the four listed names.
			if (sProcessName == string.Empty ||
				Globals.IndexOfOBDELIXString(sProcessName, "DEVENV") == -1 && 
				Globals.IndexOfOBDELIXString(sProcessName, "REGADDIN") == -1 &&
				Globals.IndexOfOBDELIXString(sProcessName, "VCSEXPRESS") == -1 && 
				Globals.IndexOfOBDELIXString(sProcessName, "VBEXPRESS") == -1)
			{
                // The ProgID comes from a ProgIdAttribute on the type, compared by full type name;
                // with none, pID stays empty and no add-in keys are written.
                object[] objectAttributes = t.GetCustomAttributes(false);
                foreach (Attribute attr in objectAttributes)
                {
                    if (Globals.CompareOBDELIXStrings(attr.GetType().FullName, "System.Runtime.InteropServices.ProgIdAttribute"))
                    {
                        ProgIdAttribute tmpObj = (ProgIdAttribute) attr;
                        pID = tmpObj.Value;
                    }
                }
                if (pID != string.Empty)
                {
                    OBDELIXAddinModule obj = null;
                    try
                    {
						// A temporary instance is needed because the add-in key values and
						// GetRegKey come from instance properties; it is disposed in finally even
						// if registration throws.
						obj = Activator.CreateInstance(t) as OBDELIXAddinModule;
						// determine the shim prog-id
						if (obj.ShimProgID == string.Empty) 
							obj.AddinRegister(pID, t, false, currentUserKeyNotFound);
						else
							obj.AddinRegister(obj.ShimProgID, t, false, true);
					}
                    finally
                    {
                        if (obj != null) obj.Dispose();
                    }
                }
            }
		}
				
		/// <exclude />
		internal void AddinUnregister(string pID, bool adminRegistration)
		{
            for (int aidx = 1; aidx <= 1024; aidx *= 2)
            {
				if (Globals.IsHostAppInstalled((OBDELIXOfficeHostApp) aidx))
                {
                    try
                    {
                        // The key is opened read-only only to test that it exists; it is closed
                        // before the parent key is opened for writing and the whole pID subtree is
                        // deleted.
                        using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.OpenKey(this.GetRegKey((OBDELIXOfficeHostApp) aidx, pID), false))
                        {
                            if (key.CurrentKey != null)
                            {
                                key.CurrentKey.Close();
                                using (OBDELIXRegistry root = OBDELIXRegistry.CurrentUser.OpenKey(this.GetRegKey((OBDELIXOfficeHostApp) aidx, ""), true))
                                {
                                    if (root.CurrentKey != null)
                                    {
                                        root.CurrentKey.DeleteSubKeyTree(pID);
                                    }
                                }
                            }
                        }
                    }
                    catch {}

                    // HKLM keys are deleted only when both RegisterForAllUsers and
                    // adminRegistration are true, the same rule used when writing them.
                    if (RegisterForAllUsers)
                    {
                        if (adminRegistration)
                        {
                            try
                            {
                                using (OBDELIXRegistry key = OBDELIXRegistry.LocalMachine.OpenKey(this.GetRegKey((OBDELIXOfficeHostApp) aidx, pID), false))
                                {
                                    if (key.CurrentKey != null)
                                    {
                                        key.CurrentKey.Close();
                                        using (OBDELIXRegistry root = OBDELIXRegistry.LocalMachine.OpenKey(this.GetRegKey((OBDELIXOfficeHostApp) aidx, ""), true))
                                        {
                                            if (root.CurrentKey != null)
                                            {
                                                root.CurrentKey.DeleteSubKeyTree(pID);
                                            }
                                        }
                                    }
                                }
                            }
                            catch {}
                        }
                    }
                }
            }
        }
        
        /// <exclude />
		public static void OBDELIXUnregister(Type t)
		{
			OBDELIXRegistry key = null;
			bool currentUserKeyNotFound = false;
			try
			{
				// The fallback to HKCR and the process-name rule below match OBDELIXRegister, so
				// unregistration skips the same hosts.
				key = (OBDELIXRegistry) OBDELIXRegistry.CurrentUser.OpenKey("Software\\Classes\\CLSID\\" + t.GUID.ToString("B"), true);
				if (key.CurrentKey == null) 
				{
					currentUserKeyNotFound = true;
					key = (OBDELIXRegistry) OBDELIXRegistry.ClassesRoot.OpenKey( "CLSID\\" + t.GUID.ToString("B"), true);
				}
			}
			catch {}
			finally
			{
				if (key != null && key.CurrentKey != null)
					key.CurrentKey.Close();
			}
			
			string sProcessName = string.Empty;
			if (currentUserKeyNotFound) 
				sProcessName = System.Diagnostics.Process.GetCurrentProcess().MainModule.ModuleName;
			
			if (sProcessName == string.Empty ||
				Globals.IndexOfOBDELIXString(sProcessName, "DEVENV") == -1 && 
				Globals.IndexOfOBDELIXString(sProcessName, "REGADDIN") == -1 &&
				Globals.IndexOfOBDELIXString(sProcessName, "VCSEXPRESS") == -1 && 
				Globals.IndexOfOBDELIXString(sProcessName, "VBEXPRESS") == -1)
			{
				string pID = string.Empty;
				object[] objectAttributes = t.GetCustomAttributes(false);
				foreach (Attribute attr in objectAttributes)
				{
					if (Globals.CompareOBDELIXStrings(attr.GetType().FullName, "System.Runtime.InteropServices.ProgIdAttribute"))
					{
						ProgIdAttribute tmpObj = (ProgIdAttribute) attr;
						pID = tmpObj.Value;
					}
				}
				if (pID != string.Empty)
				{
					OBDELIXAddinModule obj = null;
					try
					{
						obj = Activator.CreateInstance(t) as OBDELIXAddinModule;
						// Controls are uninstalled before the registry keys are deleted, while the
						// instance still holds its settings.
						obj.UninstallControls();
						if (obj.ShimProgID == string.Empty) 
							obj.AddinUnregister(pID, currentUserKeyNotFound);
						else
							obj.AddinUnregister(obj.ShimProgID, true);
					}
					finally
					{
						if (obj != null) obj.Dispose();
					}
				}
			}
		}

		/// <summary>
		/// For each type the registration service reports as registrable, the full mscoree.dll path
		/// is written into its HKCR InprocServer32 key, but only when the ProgID stored under the
		/// CLSID matches the type's ProgID.
		/// </summary>
		private void SetFullPathForMscoree(Assembly assembly, RegistrationServices regService, string mscoreePath)
		{
			// find out all implementations of mscoree.dll and set their full paths in registry
            Guid typeGuid = Guid.Empty;
            string typeProgId, processCodebasePath;
            Type[] clsTypes = regService.GetRegistrableTypesInAssembly(assembly);

			foreach (Type type in clsTypes)
			{
				try
				{
					typeGuid = type.GUID;
					typeProgId = regService.GetProgIdForType(type);

                    if (typeGuid != Guid.Empty && typeProgId != string.Empty)
                    {
                        // Guid.ToString() gives no braces, so they are added by hand to form the
                        // CLSID key name.
                        using (OBDELIXRegistry rkey = OBDELIXRegistry.ClassesRoot.OpenKey("CLSID\\{" + typeGuid.ToString() + "}\\ProgID", false))
                        {
                            if (rkey.CurrentKey != null)
                            {
                                processCodebasePath = Convert.ToString(rkey.CurrentKey.GetValue(string.Empty, string.Empty));

                                if (Globals.CompareOBDELIXStrings(processCodebasePath, typeProgId))
                                {
                                    using (OBDELIXRegistry regKey = OBDELIXRegistry.ClassesRoot.OpenKey("CLSID\\{" + typeGuid.ToString() + "}\\InprocServer32", true))
                                    {
                                        if (regKey.CurrentKey != null)
                                        {
                                            // An empty mscoreePath means the system folder;
                                            // otherwise mscoree.dll is combined with the given
                                            // directory.
                                            if (mscoreePath == string.Empty)
                                                regKey.CurrentKey.SetValue(String.Empty, Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "mscoree.dll"));
                                            else
                                                regKey.CurrentKey.SetValue(String.Empty, Path.Combine(mscoreePath, "mscoree.dll"));
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                catch
                {
                }
			}
		}

        /// <summary>
        /// The Addin context parameter is the add-in assembly's path; the core library
        /// ObroVik.MSO.dll is expected in that same folder. Nothing happens when the parameter is
        /// missing or empty.
        /// </summary>
        internal void DoAfterInstall(InstallContext Context)
        {
            string addinPath = Context.Parameters["Addin"];
            if (addinPath != null && addinPath != String.Empty)
            {
                string addinDirectory = Path.GetDirectoryName(addinPath);
				RegistrationServices regService = new RegistrationServices(); 

				#region Install AE Core Library (ObroVik.MSO.dll)
				Assembly aeAssembly = Assembly.LoadFrom(Path.Combine(addinDirectory, "ObroVik.MSO.dll"));
				// The core library is registered for COM and its type library exported and
				// registered only when GACInstall reports it is not yet installed.
				if (!GACInstall.IsInstalled(aeAssembly.FullName))
				{
					try 
                    { 
                        regService.RegisterAssembly(aeAssembly, AssemblyRegistrationFlags.None); 
                        // set full path of mscoree.dll for ObroVik.MSO.dll's types
                        SetFullPathForMscoree(aeAssembly, regService, string.Empty);

						TypelibExporter tle = new TypelibExporter();
						// export tlb from ObroVik.MSO.dll
						UCOMITypeLib tmpTypeLib = tle.ExportAssembly(aeAssembly);
						if (tmpTypeLib != null)
							Win32.RegisterTypeLib(tmpTypeLib, tle.TLBName, Path.GetDirectoryName(tle.TLBName));
					}
					catch(Exception ex) 
                    { 
                        // Error codes 1 to 4 tell which step failed; each goes through
                        // DoErrorQuestion, which lets the user continue or abort.
                        this.DoErrorQuestion(ex.Message, ex.Source, 1); 
                    }
				}

				try
				{
					// Added to the cache on every install with the add-in path as the second
					// argument, even when it was already installed.
					GACInstall.AddAssemblyToCache(Path.Combine(addinDirectory, "ObroVik.MSO.dll"), addinPath);
				}
				catch(Exception ex) 
                { 
                    this.DoErrorQuestion(ex.Message, ex.Source, 2); 
                }
				#endregion
	
				try
				{
					// install the add-in itself
					Assembly addinAssembly = Assembly.LoadFrom(addinPath);
					// RegisterAssembly returns false when the assembly has no eligible types,
					// which is reported as error 3.
					if (regService.RegisterAssembly(addinAssembly, AssemblyRegistrationFlags.SetCodeBase))
					{
                        // set full path of mscoree.dll for the add-in's types
                        SetFullPathForMscoree(addinAssembly, regService, string.Empty);
                           
						#region StoreInstallstate Settings
						try
						{
							// An empty key named after the add-in's full assembly name is created
							// under InstalledProducts; RemoveLibrary deletes it and counts what
							// remains.
							OBDELIXRegistry regKey = OBDELIXRegistry.LocalMachine.CreateKey("SOFTWARE\\ObroVik\\InstalledProducts\\ObroVik 2007 for .NET\\" + addinAssembly.FullName);
							if (regKey != null)
								regKey.Dispose();
						}
						catch {}
						#endregion
					}
					else
                    {
						this.DoErrorQuestion("The assembly " + addinAssembly.FullName + " contains no eligible types.", "ObroVik .NET", 3);
                    }    
				}
                catch (Exception ex)
                {
                    // When the installation was cancelled, the error becomes an
                    // ApplicationException that propagates to the installer instead of asking the
                    // user.
                    if (Globals.AddinInstallationCanceled)
                        throw new System.ApplicationException("The registration process has been canceled.");
					else
						this.DoErrorQuestion(ex.Message, ex.Source, 4); 
                }
            }
        }

		/// <summary>
		/// Yes returns and lets the caller continue; No throws an Exception with the same message,
		/// which ends the current install step.
		/// </summary>
		private void DoErrorQuestion(string message, string source, int code)
		{
			if (MessageBox.Show(message + " The error code is " + code.ToString() + ".\r\nClick 'Yes' to continue.", source, MessageBoxButtons.YesNo, MessageBoxIcon.Error) == System.Windows.Forms.DialogResult.No)
				throw new Exception(message); 
		}

		/// <summary>
		/// Unregisters the add-in, removes its marker key, and unregisters or dereferences the core
		/// library depending on its cache reference count.
		/// </summary>
		private void RemoveLibrary(string addinPath, string progIds)
		{
			bool isAnotherAeInstanceInstalled = false;

			if (addinPath != null && addinPath != String.Empty)
			{
				Assembly addinAssembly = Assembly.LoadFrom(addinPath);
				// get full path of "ObroVik.MSO.dll" (use current add-in path)
				string aeDllInAufPath = Path.Combine(Path.GetDirectoryName(addinPath), "ObroVik.MSO.dll");
				Assembly aeAssembly = Assembly.LoadFrom(aeDllInAufPath );

				#region delete AE reg-info
				try
				{
					// remove the registry key of the add-in
					using (OBDELIXRegistry regKey = OBDELIXRegistry.LocalMachine.OpenKey("SOFTWARE\\ObroVik\\InstalledProducts\\ObroVik 2007 for .NET\\", true)) 
						if (regKey.CurrentKey != null)
							regKey.CurrentKey.DeleteSubKey(addinAssembly.FullName);
	
					// check if there are other add-ins using AE routines
					using (OBDELIXRegistry regKey = OBDELIXRegistry.LocalMachine.OpenKey("SOFTWARE\\ObroVik\\InstalledProducts\\ObroVik 2007 for .NET\\", false))
						if (regKey.CurrentKey != null)
							if (regKey.CurrentKey.GetSubKeyNames().Length == 0)
								isAnotherAeInstanceInstalled = true;

					// if not, remove AE from registry
					if (isAnotherAeInstanceInstalled)
						using (OBDELIXRegistry regKey = OBDELIXRegistry.LocalMachine.OpenKey("SOFTWARE\\ObroVik\\InstalledProducts\\", true))
							if (regKey.CurrentKey != null)
								regKey.CurrentKey.DeleteSubKey("ObroVik .NET", false);
				}
				catch {}
#endregion

				RegistrationServices regService = new RegistrationServices();
				try { regService.UnregisterAssembly(addinAssembly); }
				catch {}

				int refCount = 0;
				try
				{
					// If reading the count fails, refCount stays 0, so the cleanup below runs and
					// the cache removal does not.
					refCount = GACInstall.GetReferenceCount(aeAssembly.FullName);
				}
				catch {}

				// Runs when at most one reference remains: refCount 1 gives 0 and runs it,
				// refCount 2 gives 1 and skips it.
				if (refCount - 1 <= 0)
				{
					try
					{
						Guid guidAe = Marshal.GetTypeLibGuidForAssembly(aeAssembly);
						// The type library is unregistered by its GUID with the core assembly's
						// major and minor version and locale 0.
						try { Win32.UnRegisterTypeLib(ref guidAe, Convert.ToUInt16(aeAssembly.GetName().Version.Major), Convert.ToUInt16(aeAssembly.GetName().Version.Minor), 0, System.Runtime.InteropServices.SYSKIND.SYS_WIN32); }
						catch {}

						string fakeAssemblyDir = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles);
						fakeAssemblyDir = System.IO.Path.Combine(fakeAssemblyDir, @"ObroVik\ObroVik.NET\" + aeAssembly.FullName);
						// remove the whole folder
						if (Directory.Exists(fakeAssemblyDir))
							Directory.Delete(fakeAssemblyDir, true);

						regService.UnregisterAssembly(aeAssembly);
					}
					catch {}
				}

				// With refCount 1 both this and the cleanup above run; with refCount 0 only the
				// cleanup runs.
				if (refCount > 0)
				{
					try 
					{
						GACInstall.RemoveAssemblyFromCache(aeAssembly.FullName, addinPath); 
					}
					catch {}
				}
			}
		}

		/// <summary>
		/// Errors from RemoveLibrary are swallowed so that uninstalling continues; DoBeforeRollback
		/// does the same during rollback.
		/// </summary>
		internal void DoBeforeUninstall(InstallContext Context)
		{
			try
			{
				this.RemoveLibrary(Context.Parameters["Addin"], Context.Parameters["ProgId"]);
			}
			catch {}
		}

		internal void DoBeforeRollback(InstallContext Context)
		{
			try
			{
				this.RemoveLibrary(Context.Parameters["Addin"], Context.Parameters["ProgId"]);
			}
			catch {}
        }
    }
#endregion
}
