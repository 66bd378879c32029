/*
 * Hosts a Windows Forms control on an Office command bar as a custom-type control, through an
 * adapter object that is created and called only by reflection. UpdateControlObj creates the
 * adapter once from the add-in module's ControlAdapterClass. It then asks the adapter's
 * CreateInstance for the Office object stored in ControlObj, refreshes the Office tag and, when
 * connected, puts the cached base values back onto the new object. Setting Control at run time
 * repeats the CreateInstance step; in design mode it only checks the size. Caption, HelpFile,
 * TooltipText and the other hidden overrides return fixed values and ignore assignments.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Design;
using System.Runtime.InteropServices;
using System.Reflection;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using Microsoft.Win32;
namespace ObroVik.MSO
{
	#region OBDELIXCommandBarAdvancedControl

	[
	ComVisible(false),
	Designer(typeof(OBDELIXCommandBarAdvancedControlDesigner)),
	ToolboxItem(false),
	DesignTimeVisible(false)
	]
	public sealed class OBDELIXCommandBarAdvancedControl: OBDELIXCommandBarControl
	{
		public OBDELIXCommandBarAdvancedControl(System.ComponentModel.IContainer container)
			: base(container)
		{
			InitializeComponent();
		}

		public OBDELIXCommandBarAdvancedControl()
		{
			InitializeComponent();
		}

		#region Component Designer generated code
		protected override void Dispose(bool disposing)
		{
			// The disposed flag means the adapter's Dispose runs at most once, however often
			// Dispose(true) is called; base.Dispose still runs on every call.
			if ( disposing && !disposed ) 
			{
				this.disposed = true;
				if ( this.controlAdapter != null )
				{
					// The adapter is typed as object, so Dispose is found by name at run time; if
					// the adapter class has no such method, InvokeMember throws.
					this.controlAdapter.GetType().InvokeMember("Dispose", BindingFlags.InvokeMethod, null, this.controlAdapter, null);
				}
			}

			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
		}
		#endregion

		#region Private Members

		private bool disposed = false;
		/// <summary>
		/// Stays null until UpdateControlObj gets a module that has a ControlAdapterClass; after
		/// that it is never replaced.
		/// </summary>
		private object controlAdapter = null;
		private System.Windows.Forms.Control control = null;

		#endregion

        #region Public properties

		[Browsable(false)]
		public object ControlAdapter
		{
			get { return this.controlAdapter; }
		}

		[Browsable(false)]
		public System.Windows.Forms.Control ActiveInstance
		{
			get 
			{ 
				if ( this.controlAdapter != null ) 
				{
					// Returns null when there is no adapter, and also when GetActiveInstance
					// returns something that is not a Control, because of the as cast.
					return this.controlAdapter.GetType().InvokeMember("GetActiveInstance", BindingFlags.Instance | BindingFlags.Public | BindingFlags.InvokeMethod, null, this.controlAdapter, null) as System.Windows.Forms.Control; 
				}
				return null; 
			}
		}

		public System.Windows.Forms.Control Control
		{
			get { return this.control; }
			set { 
				
				this.control = value;
				
				if ( this.control != null )
				{
					if ( base.DesignMode )
					{
						// At design time no Office object is built. The only check is the size: a
						// 640x400 control gets the notice because its width is over 600.
						if ( this.control.Width > 600 || this.control.Height > 480 )
						{
							MessageBox.Show("The size of the control is more than 600x480. It may be displayed incorrectly.", "Office Toolbar Designer", MessageBoxButtons.OK, MessageBoxIcon.Information); 
						}
					}
					else
					{
						// If Control is assigned before UpdateControlObj has built the adapter,
						// only the field is stored. The Office object is created later by
						// UpdateControlObj.
						if ( this.controlAdapter != null )
						{
							this.ControlObj = this.controlAdapter.GetType().InvokeMember("CreateInstance", BindingFlags.Instance | BindingFlags.Public | BindingFlags.InvokeMethod, null, this.controlAdapter, null);
							this.UpdateOfficeTag();
						}
					}
				}
			}
		}

		internal override OBDELIXAddinModule AddinModule
		{
			get
			{
				return base.AddinModule;
			}
			set
			{
				base.AddinModule = value;
			}
		}

		#endregion

        #region Override methods

		protected override object GetSupportedTypeControl()
		{
			return MsoControlType.msoControlCustom;
		}

		#endregion

		#region Hidden properties

		[Browsable(false)]
		public override bool BuiltIn
		{
			get { return false; }
		}

		[Browsable(false)]
		public override string Caption
		{
			get { return string.Empty; }
			set { }
		}

		[Browsable(false)]
		public override int HelpContextID
		{
			get { return 0; }
			set { }
		}

		[Browsable(false)]
		public override string HelpFile
		{
			get { return string.Empty;}
			set { }
		}

		[Browsable(false)]
		public override object OLEUsage
		{
			get { return MsoControlOLEUsage.msoControlOLEUsageNeither; }
			set { }
		}

		[Browsable(false)]
		public override string OnAction
		{
			get { return string.Empty;}
			set { }
		}

		[Browsable(false)]
		public override string TooltipText
		{
			get { return string.Empty;}
			set { }
		}

		#endregion

		public override void UpdateControlObj(OBDELIXAddinModule addinModule)
		{
			if ( addinModule != null )
			{
				this.AddinModule = addinModule;
				if ( this.AddinModule.ControlAdapterClass != null && this.controlAdapter == null )
				{
					Type type = this.AddinModule.ControlAdapterClass;
					// The adapter class needs a public constructor that takes this control's type
					// and an int, which is given 0 here. Without one, ci is null.
					ConstructorInfo ci = type.GetConstructor(new Type[]{this.GetType(), typeof(int)});
					this.controlAdapter = ci.Invoke(new object[]{this, 0});
				}
			}
			if ( this.ControlAdapter != null )
			{
				this.ControlObj = this.ControlAdapter.GetType().InvokeMember("CreateInstance", BindingFlags.Instance | BindingFlags.Public | BindingFlags.InvokeMethod, null, this.ControlAdapter, null);
			}
			
			// The tag is refreshed even when no adapter exists and ControlObj was not set.
			this.UpdateOfficeTag();

			// The underscore-prefixed cached values go onto the new Office object. String values
			// are copied only when the current getter returns a non-empty string.
			if ( this.IsConnected )
			{
				this.BeginGroup = this._BeginGroup;
				
				if ( this.Caption != string.Empty )
				{
					this.Caption = this._Caption;
				}

				if ( this.DescriptionText != string.Empty )
				{
					this.DescriptionText = this._DescriptionText; 
				}

				this.HelpContextID = this._HelpContextID; 

				if ( this.HelpFile != string.Empty )
				{
					this.HelpFile = this._HelpFile;
				}
							
				if ( this.Parameter != string.Empty )
				{
					this.Parameter = this._Parameter; 
				}

				this.Priority = this._Priority;

				if ( this.TooltipText != string.Empty )
				{
					this.TooltipText = this._TooltipText;
				}

				this.Visible = this._Visible; 	
			}
		}
	}
	#endregion
}
