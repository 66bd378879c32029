/*
 * Binds a .NET component to a late-bound MSForms ActiveX control: assigning ControlObj finds the
 * control's event connection point and advises this object on it, and disposal or a failed
 * liveness probe unadvises and releases the COM objects again. Derived controls supply the event
 * interface GUID, react through OnConnection, and report their type through ControlType. The
 * appearance properties read and write the control's members by name through reflection, only
 * while IsConnected holds. Each of them reports failures to the owning module's MainModule.DoError
 * instead of throwing. Each getter falls back to a fixed default.
 */
using System;
using System.ComponentModel;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Drawing;
using System.Drawing.Design;
using Microsoft.Win32;
using System.Globalization;

namespace ObroVik.MSO
{
#region ADXMSFormsControl

	/// <summary>
	///  Abstract class for Form Controls; external library: MSForms
	/// </summary>
	[Guid("09419CED-D08D-4bb2-9FB7-EF6193E2E591")]
	[ClassInterface(ClassInterfaceType.None)]  
	[ToolboxItem(false)]
	[Designer(typeof(ADXMSFormsControlDesigner))]
	public abstract class ADXMSFormsControl : System.ComponentModel.Component
	{
		#region Protected
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Makes the disposing path release the connection only once, even if Dispose is called
		/// repeatedly.
		/// </summary>
		private bool disposed = false;
		/// <summary>
		/// Connection point found for the event interface from GetGUID; it is kept so the same
		/// point can be unadvised later.
		/// </summary>
		private UCOMIConnectionPoint m_oConnectionPoint = null;
		/// <summary>
		/// Advise cookie; zero means no event subscription is active, and IsConnected and
		/// RemoveConnection both test it.
		/// </summary>
		private int m_Cookie = 0;
		protected object msfControl = null;
		#endregion
		
		#region Private
		/// <summary>
		/// Module whose MainModule receives every error caught in this class; it is assigned
		/// through SetOwner.
		/// </summary>
		private OBDELIXAddinAdditionalModule owner = null;
		private string controlName = String.Empty;

		/// <summary>
		/// Supplies the IID that ConnectTo passes to FindConnectionPoint, so each derived control
		/// decides which event interface it receives.
		/// </summary>
		internal abstract string GetGUID();
		
		internal abstract string GetVersionIndependentProgID();
		#endregion

		#region Constructors
		/// <summary>
		/// Required for Windows.Forms Class Composition Designer support
		/// </summary>
		public ADXMSFormsControl(System.ComponentModel.IContainer container)
		{
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
			container.Add(this);
			InitializeComponent();
		}

		/// <summary>
		/// Required for Windows.Forms Class Composition Designer support
		/// </summary>
		public ADXMSFormsControl()
		{
			///
			/// Required for Windows.Forms Class Composition Designer support
			///
			InitializeComponent();
		}
		#endregion

		#region Dispose
		/// <summary>
		/// Teardown runs only for an explicit dispose; the finalizer path (disposing false) goes
		/// straight to the base class.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(!disposed)
				{
					disposed = true;
					RemoveConnection();
				}
			}
			base.Dispose(disposing);
		}
		#endregion

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
		}
		#endregion
		
		/// <summary>
		/// Specifies the name of the ActiveX control that triggers events in MSForms.FormsEvent.
		/// </summary>
		[Category("Excel"), Description("")]
		[EditorAttribute(typeof(ObroVik.MSO.ADXMSFormsControlNameEditor), typeof(UITypeEditor)), Browsable(true), DefaultValue("")]
		public string ControlName
		{
			get
			{
				return this.controlName;
			}
			set
			{
				this.controlName = value;
			}
		}
		
		/// <summary>
		/// The MSForms ActiveX control that triggers events in FormsEvent.
		/// </summary>
		[Description(""), DefaultValue(null), Browsable(false)]
		public object ControlObj
		{
			get
			{
				return this.msfControl;
			}
			set
			{
				ConnectTo(value);
			}
		}

		/// <summary>
		/// Value indicating whether an object is connected to ControlObj.
		/// </summary>
		[Description(""), Browsable(false)]
		public bool IsConnected
		{
			get
			{
				// Uses a round trip of Enabled as a probe: the value is read and written back
				// unchanged. If the control no longer answers, the exception tears down the
				// connection and the result turns false.
				if (0 != m_Cookie)
				{
					try
					{
						string s = Convert.ToString(this.msfControl.GetType().InvokeMember("Enabled", BindingFlags.GetProperty, null, this.msfControl, null, CultureInfo.CurrentUICulture));
						this.msfControl.GetType().InvokeMember("Enabled", BindingFlags.SetProperty, null, this.msfControl, new object[]{s}, CultureInfo.CurrentUICulture);
					}
					catch
					{
						RemoveConnection();
					}
				}
				// Read after the probe, so a connection that failed just now already reports
				// false.
				return 0 != m_Cookie;
			}
		}
		
		[Description(""), Browsable(false)]
		public OBDELIXAddinAdditionalModule Owner
		{
			get
			{
				return this.owner;
			}
		}

		#region OnConnection
		/// <summary>
		/// The Connect event occurs after ControlObj has been set to a control.
		/// </summary>
		[Category("Module"), Description("")]	
		public event System.EventHandler Connect;
		#endregion

		#region ConnectTo/RemoveConnection
		internal virtual void OnConnection(bool connected)
		{
		}

		private void ConnectTo(object control)
		{
			// Reassignment first drops any earlier subscription, so at most one advise cookie is
			// held at a time.
			if (0 != m_Cookie)
				RemoveConnection();

			try
			{
				lock(this)
				{
					// The control is stored before subscribing, so a null argument simply leaves
					// the component disconnected.
					this.msfControl = control;

					if (null != this.msfControl)
					{
						Guid gidDlgEventInterface = new Guid(GetGUID());
							
						// The cast throws if the object is not a connection point container; the
						// catch below then clears msfControl.
						UCOMIConnectionPointContainer icp = (UCOMIConnectionPointContainer)this.msfControl;
						icp.FindConnectionPoint(ref gidDlgEventInterface, out this.m_oConnectionPoint);
						if (null != this.m_oConnectionPoint)
						{
							// Passes this object as the event sink; the cookie returned here is
							// what RemoveConnection later unadvises.
							this.m_oConnectionPoint.Advise(this, out this.m_Cookie);
						}
						icp = null;
					}
				}
			}
			catch
			{
				// Any failure during lookup or advise leaves ControlObj null, and that also
				// suppresses the Connect event below.
				this.msfControl = null;
			}
			finally
			{
				// Runs whether or not the connection succeeded, giving derived classes true only
				// when a cookie was obtained.
				OnConnection(m_Cookie > 0);

				// Connect is raised whenever a control remains stored, even if no connection point
				// was found for the interface.
				if (null != Connect && this.msfControl != null)
				{
					try
					{
						Connect(this, EventArgs.Empty);
					}
					catch (Exception e)
					{
						// Handler exceptions are routed to the owning module and do not propagate
						// out of the ControlObj setter.
						owner.MainModule.DoError(this, e);
					}
				}
			}
		}

		private void RemoveConnection()
		{
			lock(this)
			{
				// Does nothing unless an advise is active; in that case msfControl is left as it
				// is.
				if (0 != m_Cookie && null != m_oConnectionPoint)
				{
					try
					{
						// Unadvise failures are ignored so that both COM references are still
						// released below.
						m_oConnectionPoint.Unadvise(m_Cookie);
					}
					catch
					{
					}
					Globals.ReleaseComObject(m_oConnectionPoint);
					m_oConnectionPoint = null;
					// Resetting the cookie is what makes IsConnected return false afterwards.
					m_Cookie = 0;
					Globals.ReleaseComObject(msfControl);
					msfControl = null;
				}
			}
		}
		#endregion

		#region Set Control members

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		[Description("")]
		public Color BackColor
		{
			get
			{
				try
				{
					if (IsConnected)
					{
						// MSForms colors are Win32 COLORREF integers in BGR order, so they pass
						// through ColorTranslator; for example, Color.Red corresponds to 255
						// (0x0000FF).
						return ColorTranslator.FromWin32(Convert.ToInt32(this.msfControl.GetType().InvokeMember("BackColor", BindingFlags.GetProperty, null, this.msfControl, null)));
					}
				}
				catch (Exception e)
				{
					owner.MainModule.DoError(this, e);
				}
				// Returned both when the control is not connected and after an error has been
				// reported.
				return Color.Silver;
			}
			set
			{
				try
				{
					if (IsConnected)
					{
						this.msfControl.GetType().InvokeMember("BackColor", BindingFlags.SetProperty, null, this.msfControl, new Object[] { ColorTranslator.ToWin32(value) });
					}
				}
				catch (Exception e)
				{
					owner.MainModule.DoError(this, e);
				}
			}
		}
		
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		[Description("")]
		public bool Enabled
		{
			get
			{
				try
				{
					if (IsConnected)
					{
						// Each getter and setter re-runs the IsConnected probe first, so every
						// access performs extra late-bound calls on the control.
						return Convert.ToBoolean(this.msfControl.GetType().InvokeMember("Enabled", BindingFlags.GetProperty, null, this.msfControl, null));
					}
				}
				catch (Exception e)
				{
					owner.MainModule.DoError(this, e);
				}
				return false;
			}
			set
			{
				try
				{
					if (IsConnected)
					{
						this.msfControl.GetType().InvokeMember("Enabled", BindingFlags.SetProperty, null, this.msfControl, new Object[] { value });
					}
				}
				catch (Exception e)
				{
					owner.MainModule.DoError(this, e);
				}
			}
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		[Description("")]
		public Color ForeColor
		{
			get
			{
				try
				{
					if (IsConnected)
					{
						return ColorTranslator.FromWin32(Convert.ToInt32(this.msfControl.GetType().InvokeMember("ForeColor", BindingFlags.GetProperty, null, this.msfControl, null)));
					}
				}
				catch (Exception e)
				{
					owner.MainModule.DoError(this, e);
				}
				return Color.Black;
			}
			set
			{
				try
				{
					if (IsConnected)
					{
						this.msfControl.GetType().InvokeMember("ForeColor", BindingFlags.SetProperty, null, this.msfControl, new Object[] { ColorTranslator.ToWin32(value) });
					}
				}
				catch (Exception e)
				{
					owner.MainModule.DoError(this, e);
				}
			}
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		[Description("")]
		public Image MouseIcon
		{
			get
			{
				try
				{
					if (IsConnected)
					{
						// Only a StdPicture result is converted; any other value, including no
						// icon, falls through to the null return.
						object obj = this.msfControl.GetType().InvokeMember("MouseIcon", BindingFlags.GetProperty, null, this.msfControl, null);
						if (obj is StdPicture)
						{
							StdPicture p = obj as StdPicture;
							return System.Drawing.Image.FromHbitmap(new IntPtr(p.Handle));
						}
					}
				}
				catch (Exception e)
				{
					owner.MainModule.DoError(this, e);
				}
				return null;
			}
			set
			{
				try
				{
					if (IsConnected)
					{
						// The value is converted to an HBITMAP, which is wrapped as an OLE picture
						// through a PICTDESC of type bitmap before it is assigned.
						IntPtr p = (value as Bitmap).GetHbitmap();
						StdPicture pic = null;
						Win32.PICTDESC picdesc = new Win32.PICTDESC();
						picdesc.cbSizeOfStruct = Marshal.SizeOf(picdesc);
						picdesc.picType = Win32.PicType.PICTYPE_BITMAP;
						picdesc.handle1 = p.ToInt32();
						picdesc.handle2 = IntPtr.Zero.ToInt32();
						picdesc.handle3 = IntPtr.Zero.ToInt32();
						Guid iid = typeof(StdPicture).GUID;
						Win32.OleCreatePictureIndirect(ref picdesc, ref iid, false, ref pic);
						// If OleCreatePictureIndirect produced no picture, the control's icon
						// stays unchanged.
						if (null != pic)
						{
							this.msfControl.GetType().InvokeMember("MouseIcon", BindingFlags.SetProperty, null, this.msfControl, new Object[] { pic });
						}
					}
				}
				catch (Exception e)
				{
					owner.MainModule.DoError(this, e);
				}
			}
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		[Description("")]
		public ADXMSFormsMousePointer MousePointer
		{
			get
			{
				try
				{
					if (IsConnected)
					{
						// The integer from the control is cast straight to the enum, so values the
						// enum does not name pass through unchecked.
						return (ADXMSFormsMousePointer)Convert.ToInt32(this.msfControl.GetType().InvokeMember("MousePointer", BindingFlags.GetProperty, null, this.msfControl, null));
					}
				}
				catch (Exception e)
				{
					owner.MainModule.DoError(this, e);
				}
				return ADXMSFormsMousePointer.fmpMousePointerDefault;
			}
			set
			{
				try
				{
					if (IsConnected)
					{
						this.msfControl.GetType().InvokeMember("MousePointer", BindingFlags.SetProperty, null, this.msfControl, new Object[] { value });
					}
				}
				catch (Exception e)
				{
					owner.MainModule.DoError(this, e);
				}
			}
		}
		#endregion

		/// <summary>
		/// Must run before any error occurs, because every catch block in this class reports
		/// through owner.MainModule.
		/// </summary>
		internal virtual void SetOwner(OBDELIXAddinAdditionalModule owner)
		{
			this.owner = owner;
		}

		/// <summary>
		/// Reports the native control type.
		/// </summary>
		public abstract OBDELIXNativeMSFControl ControlType
		{
			get;
		}
	}
	
#endregion
}
