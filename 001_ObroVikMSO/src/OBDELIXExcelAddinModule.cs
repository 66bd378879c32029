/*
 * Hooks an Excel COM add-in into the host's lifecycle and manages its registry entries. The static
 * register method reads the type's ProgId and creates a temporary instance. That instance writes
 * an OPEN value of the form /A "ProgId" under the current user's Excel Options key for the
 * detected Excel version, and a bare mscoree.dll in the class's InprocServer32 key is replaced
 * with a full path. Unregistering deletes each OPEN value containing the ProgId. At run time Excel
 * calls the IDTExtensibility2 methods, which store the host object and raise matching events, with
 * handler exceptions routed through DoError.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.ComponentModel.Design;
using System.Runtime.InteropServices;
using System.Configuration.Install;
using Microsoft.Win32;
using System.IO;

namespace ObroVik.MSO
{
[Guid("AB1CAA5E-9924-463c-964C-36CC66EF8AB7"), System.ComponentModel.ToolboxItem(false), System.ComponentModel.Designer(typeof(ExcelAddinModuleDesigner), (typeof(System.ComponentModel.Design.IRootDesigner)))]
public partial class OBDELIXExcelAddinModule : Component, Extensibility.IDTExtensibility2
{
	#region IDTExtensibility2 Members

	/// <summary>
	/// Returns the object Excel passed to OnConnection, so it stays null until the add-in is
	/// connected.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false), System.ComponentModel.Browsable(false)]
	public object HostApplication
	{
	  get {return applicationObject;}
	}
	private bool disposed = false;
	private object applicationObject = null;
	/// <summary>
	/// Overwritten with the host's value in OnConnection; before that it holds the after-startup
	/// mode.
	/// </summary>
	private OBDELIXConnectMode connectMode = OBDELIXConnectMode.obdelix_cm_AfterStartup;
	/// <summary>
	/// Backing delegates for the public events below; each stays null until a handler subscribes,
	/// and each raise checks for null first.
	/// </summary>
	private OBDELIXEvents_EventHandler addinInitialize = null;
	private OBDELIXEvents_EventHandler addinStartupComplete = null;
	private OBDELIXEvents_EventHandler addinFinalize = null;
	private OBDELIXEvents_EventHandler addinBeginShutdown = null;
	private OBDELIXError_EventHandler onError = null;

	/// <summary>
	/// Sets the disposed flag only on the first explicit dispose, while the base Component dispose
	/// runs on every call.
	/// </summary>
	protected override void Dispose(bool disposing)
	{
	  if (disposing)
	  {
		if (!disposed)
		{
		  disposed = true;
		}
	  }
	  base.Dispose(disposing);
	}

	/// <summary>
	/// These overrides only call the base member; the attribute hides each of them from the COM
	/// interface.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public override int GetHashCode()
	{
	  return base.GetHashCode();
	}

	[System.Runtime.InteropServices.ComVisible(false)]
	public override bool Equals(object obj)
	{
	  return base.Equals(obj);
	}

	[System.Runtime.InteropServices.ComVisible(false)]
	public override string ToString()
	{
	  return base.ToString();
	}

	[System.Runtime.InteropServices.ComVisible(false)]
	public override System.Runtime.Remoting.ObjRef CreateObjRef(Type requestedType)
	{
	  return base.CreateObjRef(requestedType);
	}

	[System.Runtime.InteropServices.ComVisible(false)]
	public override object InitializeLifetimeService()
	{
	  return base.InitializeLifetimeService();
	}

	[System.ComponentModel.Category("Excel Add-in"), System.ComponentModel.Description("Occurs when the add-in is connected to the host application.")]
	public event OBDELIXEvents_EventHandler AddinInitialize
	{
		[System.Runtime.InteropServices.ComVisible(false)]
		add { addinInitialize += value; }
		[System.Runtime.InteropServices.ComVisible(false)]
		remove { addinInitialize -= value; }
	}

	[System.ComponentModel.Category("Excel Add-in"), System.ComponentModel.Description("Fires when the startup of the host application is complete (after the AddInInitialize event).")]
	public event OBDELIXEvents_EventHandler AddinStartupComplete
	{
		[System.Runtime.InteropServices.ComVisible(false)]
		add { addinStartupComplete += value; }
		[System.Runtime.InteropServices.ComVisible(false)]
		remove { addinStartupComplete -= value; }
	}

	[System.ComponentModel.Category("Excel Add-in"), System.ComponentModel.Description("This event fires when the add-in is disconnected from the host application, either programmatically or through the Add-in Manager.")]
	public event OBDELIXEvents_EventHandler AddinFinalize
	{
		[System.Runtime.InteropServices.ComVisible(false)]
		add { addinFinalize += value; }
		[System.Runtime.InteropServices.ComVisible(false)]
		remove { addinFinalize -= value; }
	}

	[System.ComponentModel.Category("Excel Add-in"), System.ComponentModel.Description("This event fires before the host application begins its unloading process.")]
	public event OBDELIXEvents_EventHandler AddinBeginShutdown
	{
		[System.Runtime.InteropServices.ComVisible(false)]
		add { addinBeginShutdown += value; }
		[System.Runtime.InteropServices.ComVisible(false)]
		remove { addinBeginShutdown -= value; }
	}

	[System.ComponentModel.Category("Excel Add-in"), System.ComponentModel.Description("Fires when the add-in code generates an exception.")]
	public event OBDELIXError_EventHandler OnError
	{
		[System.Runtime.InteropServices.ComVisible(false)]
		add { onError += value; }
		[System.Runtime.InteropServices.ComVisible(false)]
		remove { onError -= value; }
	}

	public OBDELIXExcelAddinModule():base() {}

	/// <summary>
	/// Builds the ProgID from the type's ProgIdAttribute and does nothing if the type has none or
	/// is not an OBDELIXExcelAddinModule. A temporary instance is created only to run registration, and
	/// it is disposed afterwards.
	/// </summary>
	public static void OBDELIXExcelAddinRegister(Type t) 
	{
		// If the type has several ProgIdAttribute entries, the loop keeps the last one it finds.
		string pID = string.Empty;
		foreach (Attribute a in t.GetCustomAttributes(false))
		{
			if (Globals.CompareOBDELIXStrings(a.GetType().FullName, "System.Runtime.InteropServices.ProgIdAttribute"))
			{
				System.Runtime.InteropServices.ProgIdAttribute pa = (System.Runtime.InteropServices.ProgIdAttribute)a;
				pID = pa.Value;
			}
		}
			if (pID != string.Empty)
			{
				// The cast yields null for types that do not derive from this class, and then
				// nothing is registered.
				OBDELIXExcelAddinModule m = (System.Activator.CreateInstance(t) as OBDELIXExcelAddinModule);
				if (m != null)
				{
					m.AutomationAddinRegister(pID);
					try
					{
						// The per-user CLSID key is tried first; the machine-wide classes root is
						// the fallback when the per-user key is absent.
						OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.OpenKey("Software\\Classes\\CLSID\\" + t.GUID.ToString("B"), false);
						if (key.CurrentKey == null)
						{
							key = OBDELIXRegistry.ClassesRoot.OpenKey("CLSID\\" + t.GUID.ToString("B"), false);
						}

						if (key.CurrentKey != null)
						{
							try
							{
								using (OBDELIXRegistry subKeyInproc = OBDELIXRegistry.OpenSubKey(key, "InprocServer32", true))
								{
									if (subKeyInproc.CurrentKey != null)
									{
										string dllPathName = (string)subKeyInproc.CurrentKey.GetValue("", string.Empty);
										// Only a value that matches the bare name mscoree.dll is
										// rewritten, for example to the same file name inside the
										// system folder; a value that already holds a full path is
										// left unchanged.
										if ((Globals.CompareOBDELIXStrings(dllPathName, "mscoree.dll")))
										{
											subKeyInproc.CurrentKey.SetValue("", System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "mscoree.dll"));
										}
									}
								}
							}
							finally
							{
								key.CurrentKey.Close();
							}
						}
					}
					catch {}
					m.Dispose();
				}
			}
	}

	public static void OBDELIXExcelAddinUnregister(Type t)
	{
		string pID = string.Empty;
		foreach (Attribute a in t.GetCustomAttributes(false))
		{
			if (Globals.CompareOBDELIXStrings(a.GetType().FullName, "System.Runtime.InteropServices.ProgIdAttribute"))
			{
				System.Runtime.InteropServices.ProgIdAttribute pa = (System.Runtime.InteropServices.ProgIdAttribute)a;
				pID = pa.Value;
			}
		}
			if (pID != string.Empty)
			{
				OBDELIXExcelAddinModule m = System.Activator.CreateInstance(t) as OBDELIXExcelAddinModule;
				if (m != null)
				{
					if (m != null)
					{
						m.AutomationAddinUnregister(pID);
						m.Dispose();
					}
				}
			}
	}

	internal void AutomationAddinRegister( string pID )
	{
		// Automation add-in entries are written only when the detected version is 10 or higher;
		// the fallback version 9 skips the write.
		int version = GetExcelVersion();
		if (version >= 10)
		{
			// The {0} placeholder takes the version, so version 16 gives
			// Software\Microsoft\Office\16.0\Excel\Options under the current user.
			RegKey(pID, "Software\\Microsoft\\Office\\{0}.0\\Excel\\Options", version);
		}
	}

	internal void AutomationAddinUnregister( string pID )
	{
		int version = GetExcelVersion();
		if (version >= 10)
		{
			UnregKey(pID, "Software\\Microsoft\\Office\\{0}.0\\Excel\\Options", version);
		}
	}

	/// <summary>
	/// Reads the default value of Excel.Application\CurVer and keeps the digits after the last dot,
	/// for example Excel.Application.16 gives 16. A missing value reads as Excel.Application.9, and
	/// a missing key or a failed conversion returns 9.
	/// </summary>
	private int GetExcelVersion()
	{
		try
		{

			using (OBDELIXRegistry key = OBDELIXRegistry.ClassesRoot.OpenKey("Excel.Application\\CurVer", false))
			{
				if (key.CurrentKey != null)
				{
					string version = key.CurrentKey.GetValue("", "Excel.Application.9").ToString();

					int index = version.LastIndexOf(".");
					if (index >= 0)
					{
						version = version.Remove(0, index + 1);
						return Convert.ToInt32(version);
					}
				}
			}

		}
		catch {}

		return 9;
	}

	/// <summary>
	/// Appends a new OPEN value without touching existing ones. The value names are sorted, and the
	/// last name that Globals.IndexOfOBDELIXString reports as starting with OPEN picks the next
	/// name. With no such name, OPEN is written. With only OPEN, OPEN1 is written. With OPEN and
	/// OPEN1, index lands on OPEN1, its suffix 1 is parsed, and OPEN2 is written.
	/// </summary>
	private void RegKey(string pID, string keyName, int version)
	{
		try
		{
			using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.OpenKey(string.Format(keyName, version), true))
			{
				if (key.CurrentKey != null)
				{
					string[] valueNames = key.CurrentKey.GetValueNames();
					Array.Sort(valueNames);
					int index = -1;
					for (int j = 0; j < valueNames.Length; j++)
					{
						if (Globals.IndexOfOBDELIXString(valueNames[j], "OPEN") == 0)
						{
							index = j;
						}
					}
					if (index == -1)
					{
						key.CurrentKey.SetValue("OPEN", "/A \"" + pID + "\"");
					}
					else if (Globals.CompareOBDELIXStrings(valueNames[index], "OPEN"))
					{
						key.CurrentKey.SetValue("OPEN1", "/A \"" + pID + "\"");
					}
					else
					{
						// Strips the four-letter OPEN prefix so that only the numeric suffix is
						// passed to Convert.ToInt32.
						string num = valueNames[index].Remove(0, 4);
						int i = Convert.ToInt32(num);
						key.CurrentKey.SetValue("OPEN" + (i + 1).ToString(), "/A \"" + pID + "\"");
					}
				}
			}
		}
		catch {}
	}

	/// <summary>
	/// Deletes every value whose name starts with OPEN and whose data contains the ProgId. This can
	/// remove more than one entry if the add-in was registered more than once.
	/// </summary>
	private void UnregKey(string pID, string keyName, int version)
	{
		try
		{
			using (OBDELIXRegistry key = OBDELIXRegistry.CurrentUser.OpenKey(string.Format(keyName, version), true))
			{
				if (key.CurrentKey != null)
				{
					string[] valueNames = key.CurrentKey.GetValueNames();
					Array.Sort(valueNames);
					for (int j = 0; j < valueNames.Length; j++)
					{
						if (Globals.IndexOfOBDELIXString(valueNames[j], "OPEN") == 0)
						{
							if (Globals.IndexOfOBDELIXString(key.CurrentKey.GetValue(valueNames[j]).ToString(), pID) >= 0)
								key.CurrentKey.DeleteValue(valueNames[j]);
						}
					}
				}
			}
		}
		catch {}
	}

	/// <summary>
	/// OnError subscribers receive the wrapped exception first and can set Handled to suppress the
	/// message box. Otherwise a message box with the class name and the exception message is shown.
	/// </summary>
	internal void DoError(System.Exception e)
	{
		OBDELIXErrorEventArgs args = new OBDELIXErrorEventArgs(e);
		if (this.onError != null)
		{
			this.onError(args);
		}
		if (!args.Handled)
		{
			MessageBox.Show(string.Format("{0} error: the add-in has fired an exception. ", this.GetType().Name) + e.Message, e.Source, MessageBoxButtons.OK, MessageBoxIcon.Hand);
		}
	}

	/// <summary>
	/// Stores the host application and casts Excel's connect mode to the local enum before
	/// AddinInitialize fires. This lets handlers read HostApplication during initialization.
	/// </summary>
	void Extensibility.IDTExtensibility2.OnConnection( object application, Extensibility.ext_ConnectMode connectMode, object addInInst, ref Array custom )
	{
		this.applicationObject = application;
		this.connectMode = (OBDELIXConnectMode)connectMode;
		if (this.addinInitialize != null)
		{
			try
			{
				// Exceptions from handlers are wrapped and passed to DoError instead of
				// propagating back into Excel.
				this.addinInitialize(this, EventArgs.Empty);
			}
			catch (System.Exception e)
			{
				DoError(OBDELIXExternalException.Wrap(e));
			}
		}
	}

	void Extensibility.IDTExtensibility2.OnAddInsUpdate( ref Array custom )
	{
	}

	/// <summary>
	/// Fires after OnConnection once Excel has finished starting, with the same error routing
	/// through DoError.
	/// </summary>
	void Extensibility.IDTExtensibility2.OnStartupComplete(ref System.Array custom )
	{
		if (this.addinStartupComplete != null)
		{
			try
			{
				this.addinStartupComplete(this, EventArgs.Empty);
			}
			catch (System.Exception e)
			{
				DoError(OBDELIXExternalException.Wrap(e));
			}
		}
	}

	void Extensibility.IDTExtensibility2.OnBeginShutdown( ref System.Array custom )
	{
		if (this.addinBeginShutdown != null)
		{
			try
			{
				this.addinBeginShutdown(this, EventArgs.Empty);
			}
			catch (System.Exception e)
			{
				DoError(OBDELIXExternalException.Wrap(e));
			}
		}
	}

	/// <summary>
	/// The disconnect mode from Excel is not passed to AddinFinalize handlers.
	/// </summary>
	void Extensibility.IDTExtensibility2.OnDisconnection(Extensibility.ext_DisconnectMode removeMode, ref System.Array custom)
	{
		if (this.addinFinalize != null)
		{
			try
			{
				this.addinFinalize(this, EventArgs.Empty);
			}
			catch (System.Exception e)
			{
				DoError(OBDELIXExternalException.Wrap(e));
			}
		}
	}

	/// <summary>
	/// Packs the error code into an ErrorWrapper. (32767 + 11) &lt;&lt; 16 is 32778 &lt;&lt; 16, or
	/// 0x800A0000, and the xlError value is ORed into the low 16 bits.
	/// </summary>
	public object CVErr(ADXxlCVError xlError)
	{
		const int xlErrorBase = 32767;
		int num = (xlErrorBase + 11) << 16;
		return new ErrorWrapper(num | (int)xlError);
	}

	#endregion
}
}
