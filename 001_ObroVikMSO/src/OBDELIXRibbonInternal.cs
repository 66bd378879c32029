/*
 * Provides design-time support for ribbon and command bar components and registers or unregisters
 * the public classes of a built add-in assembly. The two designers reject placement unless the
 * design root is an accepted module type, and each adds a "Controls..." verb that runs the
 * property's collection editor through a small private context and editor service.
 * RegistrationRunner creates a temporary AppDomain, creates an OBDELIXPrimaryOutput there, gives
 * it the owner window handle and the assembly path, and unloads the domain afterwards.
 * OBDELIXPrimaryOutput loads the assembly, picks classes by exact base type name, creates each
 * one, and writes or deletes registry keys for each Office host or smart tag, reporting every
 * outcome in a message box. SpeacialWarningException carries messages shown as warnings rather
 * than as error dialogs.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Design;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Security.Policy;
using System.Linq;

namespace ObroVik.MSO {
	/// <summary>
	/// Designer for OBDELIXRibbonCustomControl; Initialize must run before the other members, since
	/// they all read the instance field it sets.
	/// </summary>
	internal class OBDELIXRibbonComponentDesigner : ComponentDesigner {
		/// <summary>
		/// Built on first read of Verbs and reused after that.
		/// </summary>
		private DesignerVerbCollection verbCollection = null;
		private OBDELIXAddinModule module = null;
		private OBDELIXRibbonCustomControl instance = null;

		public OBDELIXRibbonComponentDesigner() { }

		/// <summary>
		/// Gives the design environment the ribbon's child controls so it can handle them together
		/// with the ribbon.
		/// </summary>
		public override ICollection AssociatedComponents {
			get {
				if(this.instance.AsRibbon.Controls != null) {
					// Copies the items into a new list sized to the current count, so later
					// changes to Controls do not change the returned collection.
					ArrayList arraylist = new ArrayList(this.instance.AsRibbon.Controls.Count);
					for (int i = 0; i < this.instance.AsRibbon.Controls.Count; i++) {
						arraylist.Add(this.instance.AsRibbon.Controls[i]);
					}
					return arraylist; 
				}
				else {
					// Used only when the ribbon has no Controls collection.
					return base.AssociatedComponents;
				}
			}
		}

		public override void Initialize(IComponent component) {
			base.Initialize (component);
			// The instance is set before the host check, so it is assigned even when the check
			// below throws.
			this.instance = component as OBDELIXRibbonCustomControl;
			IDesignerHost host = GetService(typeof(IDesignerHost)) as IDesignerHost;
			// The component can only be sited on a designer whose root is an OBDELIXAddinModule, so
			// the module field is never null after initialization.
			if(!(host.RootComponent is OBDELIXAddinModule)) {
				throw new Exception("It isn't possible to place the " + component.GetType().Name + " component here!");
			}
			this.module = host.RootComponent as OBDELIXAddinModule;
		}

		public override DesignerVerbCollection Verbs {
			get {
				if (this.verbCollection == null) {
					// Holds one verb, "Controls...", which opens the collection editor through
					// OnVerbControls.
					this.verbCollection = new DesignerVerbCollection(new DesignerVerb[] { new DesignerVerb("Controls...", new EventHandler(this.OnVerbControls)) });
				}
				return this.verbCollection;
			}
		}

		/// <summary>
		/// Looks up the Controls property, runs its editor with this designer's own context and
		/// editor service, and writes the edited value back through the property descriptor.
		/// </summary>
		protected void OnVerbControls(object sender, EventArgs e) {
			PropertyDescriptor pd = TypeDescriptor.GetProperties(this.instance)["Controls"];
			if (pd != null) {
				OBDELIXRibbonCollectionEditor itemsCollectionEditor = pd.GetEditor(typeof(UITypeEditor)) as OBDELIXRibbonCollectionEditor;
				pd.SetValue(this.instance, itemsCollectionEditor.EditValue(new CustomTypeDescriptorContext(this.instance, pd), new CustomEditorService(itemsCollectionEditor), this.instance.AsRibbon.Controls));
			}
		}

		/// <summary>
		/// Minimal editor context: OnComponentChanging always returns true, so the editor may
		/// always go ahead, and OnComponentChanged does nothing.
		/// </summary>
		private class CustomTypeDescriptorContext : ITypeDescriptorContext {
			private OBDELIXRibbonCustomControl ribbonControl; private PropertyDescriptor propDesc;

			public CustomTypeDescriptorContext(OBDELIXRibbonCustomControl ribbonControl, PropertyDescriptor propDesc) {
				this.propDesc = propDesc; this.ribbonControl = ribbonControl;
			}
			public IContainer Container { get { return this.ribbonControl.Container; } }
			public object Instance { get { return this.ribbonControl; } }
			public PropertyDescriptor PropertyDescriptor { get { return this.propDesc; } }
			public void OnComponentChanged() { }
			public bool OnComponentChanging() { return true; }
			/// <summary>
			/// Services are taken from the ribbon control's site, so the control must be sited when
			/// the editor asks for one.
			/// </summary>
			public object GetService(Type serviceType) { return this.ribbonControl.Site.GetService(serviceType); }
		}

		/// <summary>
		/// Serves as the editor service and also as the owner window of the editor's dialog.
		/// </summary>
		private class CustomEditorService : IServiceProvider, System.Windows.Forms.Design.IWindowsFormsEditorService, System.Windows.Forms.IWin32Window {
			private OBDELIXRibbonCollectionEditor editor;

			[DllImport("user32.dll", CharSet = CharSet.Auto)]
			private static extern IntPtr GetForegroundWindow();

			public CustomEditorService(OBDELIXRibbonCollectionEditor editor) {
				this.editor = editor;
			}

			/// <summary>
			/// The owner is whichever window is in the foreground at the moment the dialog asks for
			/// it.
			/// </summary>
			public IntPtr Handle { get { return GetForegroundWindow(); } }
			/// <summary>
			/// Only the editor service is supplied, and it is this object; every other service type
			/// yields null.
			/// </summary>
			public object GetService(Type serviceType) {
				if (serviceType == typeof(System.Windows.Forms.Design.IWindowsFormsEditorService)) {
					return this;
				}
				return null;
			}
			public DialogResult ShowDialog(Form dialog) {
				// The font is set in world units before the dialog is shown.
				dialog.Font = new Font("Tahoma", 11.0f, GraphicsUnit.World);
				(dialog as OBDELIXCustomTreeViewCollectionEditor.OBDELIXCustomCollectionForm).ShowDialog(this);
				// The result is read from the form's DialogResult after the modal call returns.
				return dialog.DialogResult;
			}
			/// <summary>
			/// Drop-down editing is not supported; only modal dialogs are shown.
			/// </summary>
			public void DropDownControl(Control ctl) { }
			public void CloseDropDown() { }
		}

		protected override void Dispose(bool disposing) {
			base.Dispose(disposing);
		}

		public override void OnSetComponentDefaults() {
			// When the component is first added, its caption takes the site name, so a component
			// sited as "tab1" gets the caption "tab1".
			instance.AsRibbon.Caption = instance.Site.Name;
			base.OnSetComponentDefaults();
		}
	}
	internal class RegistrationRunner {
		/// <summary>
		/// Runs registration in a throwaway AppDomain; handle is the native owner window handle for
		/// the message boxes shown there.
		/// </summary>
		public static void Execute(string assemblyfile, OBDELIXMode opMode, string kind, string configurationName, string projectFolder, int handle) {
			Evidence ev = null;
			AppDomain domain = null;
			// A new GUID in the name keeps each run's domain name unique.
			string domainName = "OBDELIXReg: " + Guid.NewGuid().ToString();
			// The path is made absolute in the calling domain, so a relative path resolves against
			// this process's current directory.
			string fullname = Path.GetFullPath(assemblyfile);
			OBDELIXPrimaryOutput primaryOutput = null; AppDomain parentDomain = null;
			try {
				parentDomain = AppDomain.CurrentDomain;
				// Every failed resolve in the calling domain is answered with this assembly. This
				// lets the OBDELIXPrimaryOutput proxy type resolve when it is unwrapped here. The
				// handler is removed in the finally block so it does not outlive the call.
				parentDomain.AssemblyResolve += new ResolveEventHandler(AssemblyResolveEventHandler);
				domain = AppDomain.CreateDomain(domainName, ev);
				if (domain == null) {
					throw new ApplicationException("Unable to create an instance of the AppDomain class.");
				}
				Type rt = typeof(OBDELIXPrimaryOutput);
				// OBDELIXPrimaryOutput derives from MarshalByRefObject, so this returns a proxy
				// and the calls below run in the new domain.
				primaryOutput = domain.CreateInstanceFromAndUnwrap(Assembly.GetAssembly(rt).Location, rt.FullName) as OBDELIXPrimaryOutput;
				if(primaryOutput != null) {
					// The handle must be set before registration so the message boxes have an
					// owner; without it mainWindow stays null.
					primaryOutput.SetHandle(handle);
					// The add-in assembly is loaded inside the child domain, so unloading that
					// domain in the finally block releases it from this process.
					primaryOutput.RegisterPrimaryOutput(fullname, (int)opMode, kind, configurationName, projectFolder, domain);
				}
				else {
					throw new ApplicationException("Unable to create proxy for the OBDELIXPrimaryOutput class.");
				}
			}
			finally {
				// Cleanup runs even when domain or proxy creation failed; each step checks for
				// null first.
				if (parentDomain != null) { 
					// A new delegate for the same static method compares equal, so this removes
					// the handler added above.
					parentDomain.AssemblyResolve -= new ResolveEventHandler(AssemblyResolveEventHandler); 
				}
				if (domain != null) { 
					AppDomain.Unload(domain); 
				}
			}
		}

		/// <summary>
		/// Returns this assembly whatever name was requested.
		/// </summary>
		public static Assembly AssemblyResolveEventHandler(object sender, ResolveEventArgs args) {
			return typeof(RegistrationRunner).Assembly;
		}
	}
	/// <summary>
	/// Does its registration work inside the child domain and is called from the parent through a
	/// proxy.
	/// </summary>
	internal class OBDELIXPrimaryOutput : MarshalByRefObject {
		private MainWindow mainWindow = null;

		/// <summary>
		/// Wraps a raw int handle as an IWin32Window so it can own message boxes.
		/// </summary>
		private class MainWindow : System.Windows.Forms.IWin32Window {
			private int handle = 0;
			public MainWindow(int handle) { this.handle = handle; }
			#region System.Windows.Forms.IWin32Window Members
			public IntPtr Handle { get { return new IntPtr(handle); } }
			#endregion
		}

		public OBDELIXPrimaryOutput() { }
		public void SetHandle(int handle) {
			this.mainWindow = new MainWindow(handle);
		}
		/// <summary>
		/// Reads the whole file into an array sized to the stream length; the stream is closed in
		/// finally even if reading throws.
		/// </summary>
		private byte[] LoadFile(string filename) {
			FileStream fs = null;
			byte[] fileInBytes = null;
			try {
				fs = new FileStream(filename, FileMode.Open);
				fileInBytes = new byte[fs.Length];
				fs.Read(fileInBytes, 0, fileInBytes.Length);
			}
			finally {
				if(fs != null) { fs.Close(); }
			}
			return fileInBytes;
		}
		/// <summary>
		/// For 5 this returns " Error code is 5.", with a leading space for appending to a message.
		/// </summary>
		private string GetErrorNumber(int number) {
			return (" Error code is " + number.ToString() + ".");
		}

		/// <summary>
		/// The title uses the sender's full type name; called with this, it names
		/// OBDELIXPrimaryOutput.
		/// </summary>
		public void ShowErrorDialog(object sender, Exception e) {
			string advice = "Error occured in the code of ObroVik .NET (MS Office) library. See 'Details' section to get more detailed information about the error.";
			string template = "{0} error: the add-in has fired an exception. ";
			OBDELIXExceptionManager.ShowDialog(String.Format(template, sender.GetType().FullName), advice, e, MessageBoxButtons.OK, MessageBoxIcon.Error, OBDELIXExceptionManager.UserErrorDefaultButton.Default);
		}

		/// <summary>
		/// Walks every type of every module; each type has its own try block, so one failing class
		/// does not stop the rest, and the outer catch reports load or type-listing failures.
		/// </summary>
		public void RegisterPrimaryOutput(string primaryOutput, int opMode, string kind, string configurationName, string projectFolder, AppDomain domain) {
			Assembly assembly = null;
			try {
				assembly = System.Reflection.Assembly.LoadFrom(primaryOutput);
				if (assembly == null) { return; }

				object module = null;
				Module[] modules = assembly.GetModules();
				foreach (Module asmModule in modules) {
					Type[] types = asmModule.GetTypes();
					foreach (Type type in types) {
						// Only public classes are considered. The base type must match exactly, so
						// a class deriving from a subclass of OBDELIXAddinModule is not picked up.
						if (!type.IsPublic || !type.IsClass) { continue; }
						try {
							if (Globals.CompareOBDELIXStrings(type.BaseType.FullName, "ObroVik.MSO.OBDELIXAddinModule")) {
								// Created through its parameterless constructor.
								module = Activator.CreateInstance(type); if (module == null) { continue; }
								if (PerformAddinRegistration(module, opMode)) { MessageBox.Show(this.mainWindow, "Successfully " + (opMode == 1 ? "registered" : "unregistered") + " OBDELIX Add-in, " + type.FullName, "ObroVik .NET", MessageBoxButtons.OK, MessageBoxIcon.Information); }
								else { MessageBox.Show(this.mainWindow, "Can't " + (opMode == 1 ? "register" : "unregister") + " OBDELIX Add-in, " + type.FullName, "ObroVik .NET", MessageBoxButtons.OK, MessageBoxIcon.Error); }
							}
							else if (Globals.CompareOBDELIXStrings(type.BaseType.FullName, "ObroVik.RTD.ADXRTDServerModule")) {
								// RTD server classes are not created and no registry work is done
								// here; only the message is shown.
								MessageBox.Show(this.mainWindow, "Successfully " + (opMode == 1 ? "registered" : "unregistered") + " OBDELIX RTD Server, " + type.FullName, "ObroVik .NET", MessageBoxButtons.OK, MessageBoxIcon.Information);
							}
							else if (Globals.CompareOBDELIXStrings(type.BaseType.FullName, "ObroVik.SmartTag.OBDELIXSmartTagActionImpl")) {
								module = Activator.CreateInstance(type); if (module == null) { continue; }
								if (PerformSmartTagActionRegistration(module, type, opMode)) { MessageBox.Show(this.mainWindow, "Successfully " + (opMode == 1 ? "registered" : "unregistered") + " OBDELIX Smart Tag Action, " + type.FullName, "ObroVik .NET", MessageBoxButtons.OK, MessageBoxIcon.Information); }
								else { MessageBox.Show(this.mainWindow, "Can't " + (opMode == 1 ? "register" : "unregister") + " OBDELIX Smart Tag Action, " + type.FullName, "ObroVik .NET", MessageBoxButtons.OK, MessageBoxIcon.Error); }
							}
							else if (Globals.CompareOBDELIXStrings(type.BaseType.FullName, "ObroVik.SmartTag.OBDELIXSmartTagRecognizerImpl")) {
								module = Activator.CreateInstance(type); if (module == null) { continue; }
								if (PerformSmartTagRecognizerRegistration(module, type, opMode)) { MessageBox.Show(this.mainWindow, "Successfully " + (opMode == 1 ? "registered" : "unregistered") + " OBDELIX Smart Tag Recognizer, " + type.FullName, "ObroVik .NET", MessageBoxButtons.OK, MessageBoxIcon.Information); }
								else { MessageBox.Show(this.mainWindow, "Can't " + (opMode == 1 ? "register" : "unregister") + " OBDELIX Smart Tag Recognizer, " + type.FullName, "ObroVik .NET", MessageBoxButtons.OK, MessageBoxIcon.Error); }
							}
						}
						catch (SpeacialWarningException ex) { MessageBox.Show(ex.Message, "ObroVik .NET", MessageBoxButtons.OK, MessageBoxIcon.Warning); }
						catch (Exception ex) { ShowErrorDialog(this, ex); }
						finally {
							// module is declared outside the loop, so clearing it after Dispose
							// keeps the next type, for example an RTD server that never assigns
							// it, from disposing the same object again.
							if (module != null) { module.GetType().InvokeMember("Dispose", BindingFlags.InvokeMethod, null, module, null); module = null; }
						}
					}
				}
			}
			catch (Exception ex) { ShowErrorDialog(this, ex); }
			finally { assembly = null; }
		}

		/// <summary>
		/// For each registrable type whose CLSID key already lists the same ProgID, sets the
		/// default value of InprocServer32 to the full path of mscoree.dll; errors are ignored one
		/// type at a time.
		/// </summary>
		private void SetFullPathForMscoree(Assembly assembly, System.Runtime.InteropServices.RegistrationServices regService, string mscoreePath) {
			Guid classGuid = Guid.Empty; string progid2, progid1; Type[] types = regService.GetRegistrableTypesInAssembly(assembly);
			foreach (Type type in types) {
				try {
					classGuid = type.GUID; progid1 = regService.GetProgIdForType(type);
					// Types with no GUID or an empty ProgID are skipped.
					if (classGuid != Guid.Empty && progid1 != String.Empty) {
						using (OBDELIXRegistry clsidKey = OBDELIXRegistry.ClassesRoot.OpenKey(("CLSID\\{" + classGuid.ToString() + "}\\ProgID"), false)) {
							if (clsidKey.CurrentKey != null) {
								progid2 = (string)clsidKey.CurrentKey.GetValue("", String.Empty);
								// Only entries whose stored ProgID matches this type's ProgID are
								// rewritten.
								if (Globals.CompareOBDELIXStrings(progid2, progid1)) {
									using (OBDELIXRegistry clsidKey2 = OBDELIXRegistry.ClassesRoot.OpenKey(("CLSID\\{" + classGuid.ToString() + "}\\InprocServer32"), true)) {
										if (clsidKey2.CurrentKey != null) {
											// An empty path falls back to the system folder,
											// giving that folder combined with "mscoree.dll".
											if (mscoreePath == String.Empty) {
												clsidKey2.CurrentKey.SetValue("", Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "mscoree.dll"));
											}
											else {
												clsidKey2.CurrentKey.SetValue("", Path.Combine(mscoreePath, "mscoree.dll"));
											}
										}
									}
								}
							}
						}
					}
				}
				catch { }
			}
		}

		/// <summary>
		/// Reads the add-in's members by reflection, deletes its old keys for every installed host,
		/// then writes new keys when registering or calls UninstallControls when unregistering; a
		/// missing ProgID or empty SupportedApps throws SpeacialWarningException.
		/// </summary>
		private bool PerformAddinRegistration(object addin, int opMode) {
			bool res = false;
			string progid = Convert.ToString(addin.GetType().InvokeMember("GetProgID", BindingFlags.InvokeMethod, null, addin, null));
			// The friendly name is read before the ProgID check so both warning messages can quote
			// it.
			string friendlyName = Convert.ToString(addin.GetType().InvokeMember("AddinName", BindingFlags.GetProperty, null, addin, null));
			if (progid != String.Empty) {
				bool forAllUsers = Convert.ToBoolean(addin.GetType().InvokeMember("RegisterForAllUsers", BindingFlags.GetProperty, null, addin, null));
				int supported = Convert.ToInt32(addin.GetType().InvokeMember("SupportedApps", BindingFlags.GetProperty, null, addin, null));
				// SupportedApps is a bit mask of hosts; zero selects none, so the add-in is
				// refused.
				if (supported == 0) {
					throw new SpeacialWarningException(String.Concat("The SupportedApps property can't be empty. The \'", friendlyName, "\' add-in will not be registered/unregistered."));
				}
				// i takes the ten values 1, 2, 4 up to 512, each cast to one host; cleanup covers
				// every installed host, not only the supported ones.
				for (int i = 1; i <= 512; i *= 2) {
					if (Globals.IsHostAppInstalled((OBDELIXOfficeHostApp)i)) {
						try {
							// Opens the key read-only just to test that it exists, then opens the
							// parent writable and deletes the whole ProgID subtree; failures for a
							// host are ignored.
							using (OBDELIXRegistry AddInKey = OBDELIXRegistry.CurrentUser.OpenKey(Globals.GetRegKey((OBDELIXOfficeHostApp)i, progid), false)) {
								if (AddInKey.CurrentKey != null) {
									AddInKey.CurrentKey.Close();
									using (OBDELIXRegistry RegKey = OBDELIXRegistry.CurrentUser.OpenKey(Globals.GetRegKey((OBDELIXOfficeHostApp)i, string.Empty), true)) {
										if (RegKey.CurrentKey != null) {
											RegKey.CurrentKey.DeleteSubKeyTree(progid);
										}
									}
								}
							}
						}
						catch { }
						// The machine-wide copy is removed only when the add-in registers for all
						// users.
						if (forAllUsers) {
							try {
								using (OBDELIXRegistry AddInKey = OBDELIXRegistry.LocalMachine.OpenKey(Globals.GetRegKey((OBDELIXOfficeHostApp)i, progid), false)) {
									if (AddInKey.CurrentKey != null) {
										AddInKey.CurrentKey.Close();
										using (OBDELIXRegistry RegKey = OBDELIXRegistry.LocalMachine.OpenKey(Globals.GetRegKey((OBDELIXOfficeHostApp)i, string.Empty), true)) {
											if (RegKey.CurrentKey != null) {
												RegKey.CurrentKey.DeleteSubKeyTree(progid);
											}
										}
									}
								}
							}
							catch { }
						}
					}
				}
				// 1 registers and 2 uninstalls controls; any other value leaves only the cleanup
				// above.
				switch (opMode) {
					case 1:
						string description = Convert.ToString(addin.GetType().InvokeMember("Description", BindingFlags.GetProperty, null, addin, null));
						int behavior = Convert.ToInt32(addin.GetType().InvokeMember("LoadBehavior", BindingFlags.GetProperty, null, addin, null));
						for (int i = 1; i <= 512; i *= 2) {
							// With supported = 5, only bits 1 and 4 pass, and each is written only
							// if that host is installed.
							if ((supported & i) == i && Globals.IsHostAppInstalled((OBDELIXOfficeHostApp)i)) {
								try {
									using (OBDELIXRegistry AddInKey = OBDELIXRegistry.CurrentUser.CreateKey(Globals.GetRegKey((OBDELIXOfficeHostApp)i, progid))) {
										if (AddInKey.CurrentKey != null) {
											// An empty friendly name falls back to the class name.
											AddInKey.CurrentKey.SetValue("FriendlyName", (friendlyName != String.Empty ? friendlyName : addin.GetType().Name));
											AddInKey.CurrentKey.SetValue("Description", description);
											// Written as an int, so it is stored as a DWORD value.
											AddInKey.CurrentKey.SetValue("CommandLineSafe", (int)0);
											// OBDELIXStartMode is written only under HKCU. The HKLM
											// copy below gets the other values but not this one.
											AddInKey.CurrentKey.SetValue("OBDELIXStartMode", "FIRSTSTART");
											AddInKey.CurrentKey.SetValue("LoadBehavior", behavior);
										}
									}
								}
								catch { }
								if (forAllUsers) {
									try {
										using (OBDELIXRegistry AddInKey = OBDELIXRegistry.LocalMachine.CreateKey(Globals.GetRegKey((OBDELIXOfficeHostApp)i, progid))) {
											if (AddInKey.CurrentKey != null) {
												AddInKey.CurrentKey.SetValue("FriendlyName", (friendlyName != String.Empty ? friendlyName : addin.GetType().Name));
												AddInKey.CurrentKey.SetValue("Description", description);
												AddInKey.CurrentKey.SetValue("CommandLineSafe", (int)0);
												AddInKey.CurrentKey.SetValue("LoadBehavior", behavior);
											}
										}
									}
									catch { }
								}
							}
						}
						break;
					case 2:
						// The keys were already deleted above, so unregistering only has to remove
						// the add-in's controls.
						addin.GetType().InvokeMember("UninstallControls", BindingFlags.InvokeMethod, null, addin, null);
						break;
				}
				// Registry failures inside the loops were swallowed, so true is returned even when
				// some writes failed.
				res = true;
			}
			else {
				throw new SpeacialWarningException("The \'" + friendlyName + "\' add-in doesn't have the ProgID.");
			}
			return res;
		}

		/// <summary>
		/// Deletes the action's HKCU key, then when registering and the module does not use a shim,
		/// recreates it empty; returns false only if a registry step throws.
		/// </summary>
		private bool PerformSmartTagActionRegistration(object actionObj, Type actionType, int opMode) {
			bool ret = true;
			try {
				using(OBDELIXRegistry ActionKey = OBDELIXRegistry.CurrentUser.OpenKey(@"Software\Microsoft\Office\Common\Smart Tag\Actions", true)){
					if (ActionKey.CurrentKey != null) {
						// The braced GUID string is used as given here and upper-cased on
						// creation; registry key names ignore case, so both name the same key.
						ActionKey.CurrentKey.DeleteSubKey(actionType.GUID.ToString("B"), false);
					}
				}
			}
			catch { return false; }
			switch (opMode) {
				case 1:
					bool useShim = false;
					// With no SmartTagModule, useShim stays false and the key is written.
					object sc = actionObj.GetType().InvokeMember("SmartTagModule", BindingFlags.GetProperty, null, actionObj, null);
					if(sc != null) {
						useShim = Convert.ToBoolean(sc.GetType().InvokeMember("UseShim", BindingFlags.GetProperty, null, sc, null));
					}
					// With a shim, the old key is still deleted but no new one is made.
					if(useShim) { break; }
					try {
						// The empty using block only creates the key and then releases it.
						using(OBDELIXRegistry ActionKey = OBDELIXRegistry.CurrentUser.CreateKey(@"Software\Microsoft\Office\Common\Smart Tag\Actions\" + Globals.ToUpperOBDELIXString(actionType.GUID.ToString("B")))){ }
					}
					catch { return false; }
					break;
				default: break;
			}
			return ret;
		}

		/// <summary>
		/// Same steps as the action version, under the Recognizers key.
		/// </summary>
		private bool PerformSmartTagRecognizerRegistration(object recognizerObj, Type recognizerType, int opMode) {
			bool ret = true;
			try {
				using(OBDELIXRegistry RecognizerKey = OBDELIXRegistry.CurrentUser.OpenKey(@"Software\Microsoft\Office\Common\Smart Tag\Recognizers", true)){
					if (RecognizerKey.CurrentKey != null) {
						RecognizerKey.CurrentKey.DeleteSubKey(recognizerType.GUID.ToString("B"), false);
					}
				}
			}
			catch { return false; }
			switch (opMode) {
				case 1:
					bool useShim = false;
					object sc = recognizerObj.GetType().InvokeMember("SmartTagModule", BindingFlags.GetProperty, null, recognizerObj, null);
					if(sc != null) {
						useShim = Convert.ToBoolean(sc.GetType().InvokeMember("UseShim", BindingFlags.GetProperty, null, sc, null));
					}
					if(useShim) { break; }
					try {
						using(OBDELIXRegistry RecognizerKey = OBDELIXRegistry.CurrentUser.CreateKey(@"Software\Microsoft\Office\Common\Smart Tag\Recognizers\" + Globals.ToUpperOBDELIXString(recognizerType.GUID.ToString("B")))){ }
					}
					catch { return false; }
					break;
				default: break;
			}
			return ret;
		}
	}

	/// <summary>
	/// Caught in RegisterPrimaryOutput and shown as a warning message box with its text, instead of
	/// the error dialog.
	/// </summary>
	internal class SpeacialWarningException : Exception {
		public SpeacialWarningException() { }
		public SpeacialWarningException(string message) : base(message) { }
	}

	/// <summary>
	/// Designer for OBDELIXCommandBar; like the ribbon designer, but it also tracks property
	/// changes on the bar.
	/// </summary>
	internal class OBDELIXCommandBarDesigner : ComponentDesigner {
		private DesignerVerbCollection verbCollection = null;
		private OBDELIXCommandBar commandBar = null;
		private System.ComponentModel.Design.IComponentChangeService iComponentChangeService = null;

		public OBDELIXCommandBarDesigner() { }

		public override ICollection AssociatedComponents {
			get {
				ArrayList arraylist = new ArrayList(this.commandBar.Controls.Count);
				// Each item is cast to OBDELIXCommandBarControl as it is added to the new list.
				foreach (OBDELIXCommandBarControl control in this.commandBar.Controls) {
					arraylist.Add(control);
				}
				return arraylist;
			}
		}

		public override void Initialize(IComponent component) {
			base.Initialize(component);
			IDesignerHost host = GetService(typeof(IDesignerHost)) as IDesignerHost;
			// Set before the host check, so it is assigned even when placement is refused.
			this.commandBar = component as OBDELIXCommandBar;
			// A command bar may also be placed on an OBDELIXAddinAdditionalModule. The ribbon
			// component is limited to OBDELIXAddinModule only.
			if (!(host.RootComponent is OBDELIXAddinModule) && !(host.RootComponent is OBDELIXAddinAdditionalModule)) {
				throw new Exception("It isn't possible to place the OBDELIXCommandBar component here!");
			}

			// Subscribes to change events for the whole design surface; the handler is removed in
			// Dispose.
			this.iComponentChangeService = (System.ComponentModel.Design.IComponentChangeService)GetService(typeof(System.ComponentModel.Design.IComponentChangeService));
			if (iComponentChangeService != null) {
				iComponentChangeService.ComponentChanged += new System.ComponentModel.Design.ComponentChangedEventHandler(this.ComponentPropertyChanged);
			}
		}

		public override DesignerVerbCollection Verbs {
			get {
				if (this.verbCollection == null) {
					this.verbCollection = new DesignerVerbCollection(new DesignerVerb[] { new DesignerVerb("Controls...", new EventHandler(this.OnVerbControls)) });
				}
				return this.verbCollection;
			}
		}

		protected void OnVerbControls(object sender, EventArgs e) {
			PropertyDescriptor pd = TypeDescriptor.GetProperties(this.commandBar)["Controls"];
			if (pd != null) {
				OBDELIXCommandBarCollectionEditor itemsCollectionEditor = pd.GetEditor(typeof(UITypeEditor)) as OBDELIXCommandBarCollectionEditor;
				// The edited value is not written back, so only changes made to the passed
				// Controls collection itself remain.
				itemsCollectionEditor.EditValue(new CustomTypeDescriptorContext(this.commandBar, pd), new CustomEditorService(itemsCollectionEditor), this.commandBar.Controls);
			}
		}

		/// <summary>
		/// Same role as the ribbon designer's context, bound to the command bar and its site.
		/// </summary>
		private class CustomTypeDescriptorContext : ITypeDescriptorContext {
			private OBDELIXCommandBar commandBar; private PropertyDescriptor propDesc;

			public CustomTypeDescriptorContext(OBDELIXCommandBar commandBar, PropertyDescriptor propDesc) {
				this.propDesc = propDesc; this.commandBar = commandBar;
			}
			public IContainer Container { get { return this.commandBar.Container; } }
			public object Instance { get { return this.commandBar; } }
			public PropertyDescriptor PropertyDescriptor { get { return this.propDesc; } }
			public void OnComponentChanged() { }
			public bool OnComponentChanging() { return true; }
			public object GetService(Type serviceType) { return this.commandBar.Site.GetService(serviceType); }
		}

		/// <summary>
		/// Same role as the ribbon designer's editor service, for the command bar's collection
		/// editor.
		/// </summary>
		private class CustomEditorService : IServiceProvider, System.Windows.Forms.Design.IWindowsFormsEditorService, System.Windows.Forms.IWin32Window {
			private OBDELIXCommandBarCollectionEditor editor;

			[DllImport("user32.dll", CharSet = CharSet.Auto)]
			private static extern IntPtr GetForegroundWindow();

			public CustomEditorService(OBDELIXCommandBarCollectionEditor editor) {
				this.editor = editor;
			}

			public IntPtr Handle { get { return GetForegroundWindow(); } }
			public object GetService(Type serviceType) {
				if (serviceType == typeof(System.Windows.Forms.Design.IWindowsFormsEditorService)) {
					return this;
				}
				return null;
			}
			public DialogResult ShowDialog(Form dialog) {
				dialog.Font = new Font("Tahoma", 11.0f, GraphicsUnit.World);
				(dialog as OBDELIXCustomTreeViewCollectionEditor.OBDELIXCustomCollectionForm).ShowDialog(this);
				return dialog.DialogResult;
			}
			public void DropDownControl(Control ctl) { }
			public void CloseDropDown() { }
		}

		/// <summary>
		/// Receives changes for every component on the surface; only a named property of this bar
		/// other than Controls raises UpdateCounter, by one for each change.
		/// </summary>
		public void ComponentPropertyChanged(object sender, System.ComponentModel.Design.ComponentChangedEventArgs e) {
			// A null Member means no single property was named, and such changes are ignored.
			if (e.Member == null) return;
			if (commandBar == e.Component && !Globals.CompareOBDELIXStrings(e.Member.Name, "Controls")) {
				this.commandBar.UpdateCounter += 1;
			}
		}

		protected override void Dispose(bool disposing) {

			// Removing the handler first stops the change service from calling into a disposed
			// designer.
			if (iComponentChangeService != null) {
				iComponentChangeService.ComponentChanged -= new System.ComponentModel.Design.ComponentChangedEventHandler(this.ComponentPropertyChanged);
			}

			base.Dispose(disposing);
		}
	}
}
