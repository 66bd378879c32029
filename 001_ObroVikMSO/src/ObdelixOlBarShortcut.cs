using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Drawing.Design;


namespace ObroVik.MSO
{
	#region OBDELIXOlBarShortcut
	/// <summary>
	/// OBDELIXOlBarShortcut represents an Outlook Bar shortcut.
	/// </summary>
	[DesignTimeVisible(false)]
	[ToolboxItem(false)]
	[ComVisible(false)]
	public sealed class OBDELIXOlBarShortcut : Component
	{
		#region Fields
		private bool disposed = false;
		private bool isConnectedShortcut = false;
		private String iconFileName = string.Empty;
        private String caption = string.Empty;
		private object target = null;
		private OBDELIXOlBarShortcutCollection collection = null;
		private object shortcut = null;//ShortcutObj
		#endregion

		#region Constructors
		/// <summary>
		/// Constructor (pass a container)
		/// </summary>
		public OBDELIXOlBarShortcut(System.ComponentModel.IContainer container)
		{
			container.Add(this);
			InitializeComponent();
		}

		/// <summary>
		/// Constructor (to be used in the code)
		/// </summary>
		public OBDELIXOlBarShortcut()
		{
			InitializeComponent();
		}
		#endregion

		/// <summary>
		/// Releases the unmanaged resources used by this component and optionally releases the managed resources.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// The flag stops a second Dispose from removing this shortcut from its collection
			// twice.
			if (disposing && !disposed)
			{
				disposed = true;

				if (collection != null)
					collection.Remove(this);

				if (shortcut != null)
					Globals.ReleaseComObject(shortcut);
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
		}
	
		#region Properties
		/// <summary>
		/// The path of the icon displayed for the shortcut.
		/// </summary>
		[DefaultValue("")]
		[Browsable(true)]
		[Description("The path of the icon for the shortcut.")]
		public String IconFileName
		{
			get { return this.iconFileName; }
			set
			{
				try
				{
					if (value != String.Empty && value != null)
					{
						this.iconFileName = value;
						if (IsConnected)
							shortcut.GetType().InvokeMember("SetIcon", BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, shortcut, new object[1] { value });
					}
				}
				catch {}
			}
		}

		///<summary>
		/// Gets or sets the display name of the shortcut.
		///</summary>
		[DefaultValue("")]
		[Browsable(true)]
		[Description("Returns or sets the display name of the shortcut.")]
		public String Caption
		{
			// While connected, the name is read live from Outlook rather than from the stored
			// caption.
			get { return (IsConnected) ? Convert.ToString((shortcut.GetType()).InvokeMember("Name", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, shortcut, null)) : caption; }
			set
			{
				try
				{
					// Null and empty values are ignored, so neither the caption nor the icon path
					// can be cleared once set.
					if (value != String.Empty && value != null)
					{
						caption = value;
						if (IsConnected)
							shortcut.GetType().InvokeMember("Name", BindingFlags.SetProperty | BindingFlags.Public | BindingFlags.Instance, null, shortcut, new object[1] { value });
					}
				}
				catch {}
			}
		}

		///<summary>
		/// Gets an Object (probably a COM object) indicating the target of the shortcut.
		///</summary>
		[TypeConverter(typeof(OBDELIXObjectToStringConvertor))]
		[DefaultValue(null)]
		[Browsable(true)]
		[Description("Returns an Object (probably a COM object) indicating the target of the shortcut.")]
		public object Target
		{
			// While connected, the target comes from Outlook and may differ from the value
			// assigned at design time, which is what install uses.
			get { return (IsConnected) ? shortcut.GetType().InvokeMember("Target", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, shortcut, null) : target; }
			set { target = value; }
		}

		/// <summary>
		/// Returns a constant indicating the object's class. If isn't connected, returns zero.
		/// </summary>
		[Browsable(false)]
		[Description("Returns a constant indicating the object's class. If isn't connected, returns zero.")]
		public Int32 Class
		{
			get { return (IsConnected) ? Convert.ToInt32((shortcut.GetType()).InvokeMember("Class", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, shortcut, null)) : 0; }
		}

		/// <summary>
		/// Returns a NameSpace object (a COM object) for the current session. If isn't connected, returns null (Nothing in VB).
		/// </summary>
		[Browsable(false)]
		[Description("Returns a NameSpace object (a COM object) for the current session. If isn't connected, returns null (Nothing in VB).")]
		public object Session
		{
			get { return (IsConnected) ? (shortcut.GetType()).InvokeMember("Session", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, shortcut, null) : null; }
		}

		/// <summary>
		/// Returns the OBDELIXOlBarShortcutCollection collection that contains the OBDELIXOlBarShortcut object.
		/// </summary>
		[Browsable(false)]
		public OBDELIXOlBarShortcutCollection Collection
		{
			get { return collection; }
		}

		/// <summary>
		/// Specifies whether object is connected to Outlook's ShortcutObj.
		/// </summary>
		[Browsable(false)]
		public bool IsConnected
		{
			get
			{
				if (isConnectedShortcut)
					try
					{
						// Reading the name probes whether the COM shortcut is still alive; a
						// failure disconnects through ShortcutObj.
						Convert.ToString((shortcut.GetType()).InvokeMember("Name", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, shortcut, null));
					}
					catch
					{
						ShortcutObj = null;
					}
				return isConnectedShortcut;
			}
		}

		/// <summary>
		/// Gets or sets Outlook's ShortcutObj.
		/// </summary>
		[Browsable(false)]
		[DefaultValue(null)]
		public object ShortcutObj
		{
			get {return shortcut;}
			set {Connect(value);}
		}
		#endregion

		#region Methods
		/// <summary>
		/// Releases the held shortcut before taking the new one; a null argument leaves this object
		/// disconnected.
		/// </summary>
		private void Connect(object shortcut)
		{
			if (this.shortcut != null)
			{
				isConnectedShortcut = false;
				Globals.ReleaseComObject(this.shortcut);
			}

			this.shortcut = shortcut;

			if (this.shortcut != null)
			{
				isConnectedShortcut = true;
			}
		}

		internal void SetProperties()
		{
			if (this.IsConnected)
			{
				// Empty caption or icon path leaves Outlook's value unchanged; each step's COM
				// failure is swallowed independently.
				if (caption != String.Empty)
					try 
					{
						shortcut.GetType().InvokeMember("Name", BindingFlags.SetProperty | BindingFlags.Public | BindingFlags.Instance, null, shortcut, new object[1] { caption });
					}
					catch {}
				if (iconFileName != String.Empty)
					try
					{
						shortcut.GetType().InvokeMember("SetIcon", BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance, null, shortcut, new object[1] { iconFileName });
					}
					catch {}
			}
		}
		internal void SetCollection(OBDELIXOlBarShortcutCollection collection)
		{
			this.collection = collection;
		}
		#endregion
	}
	#endregion
}
