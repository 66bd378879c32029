/*
 * Manages one custom task pane definition across many host windows. It holds the design-time
 * settings and, through Connect, wraps each host-created CustomTaskPane in a nested adapter stored
 * in a SortedList keyed by the window's IUnknown pointer value. The Width, Height, DockPosition
 * and DockPositionRestrict setters push the value to every stored instance once the pane is
 * connected. Update and the Visible setter show the pane in the active window and hide it in the
 * others, unless the add-in module shows windows in the taskbar. The lockUpdates flag is shared
 * with the adapters through ICustomTaskPane.LockUpdates so that changes made by this code do not
 * re-enter the bookkeeping. Delete, DeleteByKey, IsTaskPaneAdded, RemovePaneRegistration and
 * Update drop entries and release the COM reference held by each removed key.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Reflection;

namespace ObroVik.MSO
{
	/// <summary>
	/// Summary description for OBDELIXTaskPane<br/>
	/// Implements the ICustomTaskPane interface.
	/// </summary>
	[ToolboxItem(false), DesignTimeVisible(false), ComVisible(false)]
	public class OBDELIXTaskPane : System.ComponentModel.Component, ICustomTaskPane
	{
		/// <summary>
		/// Backing delegates for the two public events. The add and remove accessors are
		/// Synchronized, so subscribing and unsubscribing lock on this instance.
		/// </summary>
		private OBDELIXCustomTaskPane_EventHandler dockPositionStateChangeHandler;		// OnDockPositionStateChange
		private OBDELIXCustomTaskPane_EventHandler visibleStateChangeHandler;		// OnVisibleStateChange

		private bool disposed = false;
		/// <summary>
		/// Set to true by Connect. IsConnected clears it as soon as the instance list becomes
		/// empty, and only a later Connect can set it again.
		/// </summary>
		private bool isConnectedPane = false;
		private int width = 0;
		private int height = 0;
		/// <summary>
		/// Desired visibility. Connect passes it to each new adapter as that adapter's initial
		/// stored visibility.
		/// </summary>
		private bool visible = true;
		private string controlProgID = string.Empty;
		private string title = string.Empty;
		private OBDELIXTaskPaneCollection collection = null;
		private OBDELIXAddinModule addinModule = null;
		private ADXCTPDockPositionRestrict dockPositionRestrict = ADXCTPDockPositionRestrict.ctpDockPositionRestrictNone;
		private ADXCTPDockPosition dockPosition = ADXCTPDockPosition.ctpDockPositionRight;
		private OBDELIXOfficeHostApp supportedApps = OBDELIXOfficeHostApp.ohaExcel | OBDELIXOfficeHostApp.ohaWord | OBDELIXOfficeHostApp.ohaOutlook | OBDELIXOfficeHostApp.ohaPowerPoint | OBDELIXOfficeHostApp.ohaAccess | OBDELIXOfficeHostApp.ohaInfoPath;
		/// <summary>
		/// Maps a long key, the IUnknown pointer value of a host window (0 when the pane had no
		/// window), to its adapter. Each nonzero key holds a COM reference taken in Connect, which
		/// is released when the entry is removed.
		/// </summary>
		protected SortedList instances = null;
		/// <summary>
		/// Re-entrancy guard. While it is true, the Visible setter does not propagate, the
		/// adapters' DockPosition and Visible setters do nothing, and OnVisibleStateChange skips
		/// its bookkeeping.
		/// </summary>
		private bool lockUpdates = false;
		private ADXCTPOutlookWindow outlookWindows = ADXCTPOutlookWindow.olExplorers | ADXCTPOutlookWindow.olInspectors;
		/// <summary>
		/// Stops a subscriber's handler from raising a nested event. Both events share this flag,
		/// so a dock event raised during a visibility handler is dropped as well.
		/// </summary>
		private bool inUse = false;		// check if current event fires

		/// <summary>
		/// The event that is fired when the dock position state of a custom task pane changes.
		/// </summary>
		public virtual event OBDELIXCustomTaskPane_EventHandler DockPositionStateChange
		{
			[MethodImpl(MethodImplOptions.Synchronized)] 
			add { dockPositionStateChangeHandler += value; }
			[MethodImpl(MethodImplOptions.Synchronized)] 
			remove { dockPositionStateChangeHandler -= value; }
		}

		/// <summary>
		/// The event that is fired when the visible state of a custom task pane changes.
		/// </summary>
		public virtual event OBDELIXCustomTaskPane_EventHandler VisibleStateChange
		{
			[MethodImpl(MethodImplOptions.Synchronized)] 
			add { visibleStateChangeHandler += value; }
			[MethodImpl(MethodImplOptions.Synchronized)] 
			remove { visibleStateChangeHandler -= value; }
		}

		/// <summary>
		/// Initializes a new instance of the OBDELIXTaskPane class with the specified container.
		/// </summary>
		public OBDELIXTaskPane(System.ComponentModel.IContainer container)
		{
			InitializeComponent();			
		}

		/// <summary>
		/// Initializes a new instance of the OBDELIXTaskPane class.
		/// </summary>
		public OBDELIXTaskPane()
		{
			InitializeComponent();
		}

		//Instead of overriding Finalize(), override Dispose(Boolean) and place your cleanup code there, 
		//making sure to call the Dispose(Boolean) method of the base class.
		protected override void Dispose( bool disposing )
		{
			// The disposed flag makes sure removal from the owning collection happens only once.
			if (disposing && !disposed)
			{
				disposed = true;
				if (collection != null)
					collection.Remove(this);
			}
			base.Dispose( disposing );
		}

#pragma warning disable 169	

		#region Control Designer generated code
		/// <summary>
		/// This procedure is required for Control Designer support.
		/// </summary>
		private void InitializeComponent()
		{
			instances = new SortedList();
		}

		#endregion

		/// <summary>
		/// Specifies what host applications will be supported by the task pane. 
		/// ohaFlags; default value ohaExcel | ohaWord | ohaOutlook | ohaPowerPoint | ohaAccess | ohaInfoPath.
		/// </summary>
		[DefaultValue(OBDELIXOfficeHostApp.ohaExcel | OBDELIXOfficeHostApp.ohaWord | OBDELIXOfficeHostApp.ohaOutlook | OBDELIXOfficeHostApp.ohaPowerPoint | OBDELIXOfficeHostApp.ohaAccess | OBDELIXOfficeHostApp.ohaInfoPath)]
		[Description("Specifies what host applications will be supported by the task pane.")]
		[RefreshProperties(RefreshProperties.Repaint)]
		[Browsable(true)]
		[TypeConverter(typeof(OBDELIXHostAppSetConvertor))]
		[Editor(typeof(OBDELIXSupportedAppsEditor), typeof(System.Drawing.Design.UITypeEditor))]
		public OBDELIXOfficeHostApp SupportedApps
		{
			get { return this.supportedApps;}
			set { this.supportedApps = value;}
		}

		/// <summary>
		/// Returns or sets the Outlook window types supported by the task pane. 
		/// olWindowsFlags; default value is olExplorers | olInspectors.
		/// </summary>
		[DefaultValue(ADXCTPOutlookWindow.olExplorers | ADXCTPOutlookWindow.olInspectors)]
		[Description("Returns or sets the Outlook window types supported by the task pane.")]
		[Browsable(true)]
		[TypeConverter(typeof(ADXCTPOutlookWindowsConvertor))]
		[Editor(typeof(ADXCTPOutlookWindowsEditor), typeof(System.Drawing.Design.UITypeEditor))]
		public ADXCTPOutlookWindow OutlookWindows
		{
			get{return this.outlookWindows;}
			set { this.outlookWindows = value;}
		}

		/// <summary>
		/// Returns or sets the title of the task pane.
		/// </summary>
		[DefaultValue("")]
		[Description("Returns or sets the title of the task pane.")]
		[Browsable(true)]
		public string Title
		{
			get{return this.title;}
			set{this.title = value;}
		}
		

		/// <summary>
		/// Returns or sets a boolean value specifying if the task pane is visible. true;
		/// </summary>
		[DefaultValue(true)]
		[Description("Returns or sets a boolean value specifying if the task pane is visible.")]
		[Browsable(true)]
		public bool Visible
		{	
			get 
			{
				return this.visible;
			}

			set 
			{
				object activeWindow = null;
				
				try 
				{

					this.visible = value;
					
					// Propagation happens only when connected and not already inside an update.
					// The lock stops the VisibleStateChange callbacks raised by the panes from
					// rewriting the stored visibility.
					if (IsConnected && !lockUpdates) 
					{
						this.lockUpdates = true;
						
						// In taskbar mode every window shows its own pane, so each instance is set
						// directly. VisibleRuntime records the value as well as applying it.
						if (AsCTP.AddinModule.ShowWindowsInTaskbar)
						{
							foreach (long hwnd in instances.GetKeyList()) 
							{
								try 
								{				
									IADXCustomTaskPaneInstanceAdapter pis = instances[hwnd] as IADXCustomTaskPaneInstanceAdapter;								
									if (pis.VisibleRuntime !=  value)
										pis.VisibleRuntime =  value;
								}
								catch {}
							}
						}
						else 
						{
							// Otherwise only the active window's pane is shown. The host's
							// ActiveWindow is read late-bound, and its IUnknown pointer value is
							// compared with the keys used in Connect.
							activeWindow = this.AsCTP.AddinModule.HostApplication.GetType().InvokeMember("ActiveWindow", BindingFlags.GetProperty, (Binder)null, this.AsCTP.AddinModule.HostApplication, null);

							long activeHWND = System.Runtime.InteropServices.Marshal.GetIUnknownForObject(activeWindow).ToInt64();
							foreach (long hwnd in instances.GetKeyList()) 
							{
								try 
								{
									// For example, with value true, keys A and B and B active, A
									// is hidden now but stores Visibility=true so it appears when
									// A is activated later, while B is shown at once.
									if (activeHWND != hwnd)
									{
										(instances[hwnd] as IADXCustomTaskPaneInstanceAdapter).VisibleInternal = false;
										(instances[hwnd] as IADXCustomTaskPaneInstanceAdapter).Visibility = value;
									}
								}
								catch{}
							}

							try 
							{
                                if (instances.ContainsKey(activeHWND))
								{
									(instances[activeHWND] as IADXCustomTaskPaneInstanceAdapter).VisibleRuntime = value;
								}
							}
							catch{}
						}
					}
				}
				finally 
				{
					// The lock is cleared and the window released even when the reflection call
					// throws.
					this.lockUpdates = false;
					if (activeWindow != null)
						Globals.ReleaseComObject(activeWindow);
				}
			}
		}

		/// <summary>
		/// Specifies a UserControl that is shown as a task pane.
		/// </summary>
		[DefaultValue(null)]
		[Description("Specifies a UserControl that is shown as a task pane.")]
		[Browsable(true)]
		[Editor(typeof(OBDELIXProgIdEditor), typeof(System.Drawing.Design.UITypeEditor))]
		public string ControlProgID
		{
			get{return this.controlProgID;}
			set{this.controlProgID = value;}
		}

		/// <summary>
		/// Returns the initial height of a custom task pane (as set at design-time) or sets the height of all task 
		/// pane instances at run-time. 
		/// </summary>
		[DefaultValue(0)]
		[Description("Returns the initial height of a custom task pane (as set at design-time) or sets the height of all task pane instances at run-time. ")]
		[Browsable(true)]
		public int Height
		{
			get{return this.height;}

			set 

			{
				// Negative values are ignored. Zero is stored, but Connect applies Height only
				// when it is greater than 0.
				if (value >= 0)
				{
					this.height = value;
					if (IsConnected) 
					{
						foreach (long hwnd in instances.GetKeyList()) 
						{
							try 
							{
								// A failure on one instance is swallowed so that the remaining
								// windows still get updated.
								if ((instances[hwnd] as OBDELIXCustomTaskPaneInstance).Height != value)
									(instances[hwnd] as OBDELIXCustomTaskPaneInstance).Height = value;	
							}
							catch {}
						}
					}
				}
			}
		}

		/// <summary>
		/// Returns the OBDELIXCustomTaskPaneInstance for the specified window.
		/// </summary>
		[Browsable(false)]
		[Description("Returns the OBDELIXCustomTaskPaneInstance for the specified window.")]
		public OBDELIXCustomTaskPaneInstance this[object window]
		{
			get	
			{
				// x stays 0 for a null or non-COM window, so the lookup then matches only a pane
				// that was connected without a window. The temporary reference taken here is
				// released in the finally block.
				long x = 0;
				try
				{
			
					if (window != null)
					{
						Type tp = window.GetType();
						if (tp.IsCOMObject)
							x = System.Runtime.InteropServices.Marshal.GetIUnknownForObject(window).ToInt64();
					}
				}
				catch{}

				try
				{
					if (instances.ContainsKey(x))
					{
						OBDELIXCustomTaskPaneInstance p = instances[x] as OBDELIXCustomTaskPaneInstance;
						return p;
					}

					// When there is no exact match, the first entry in ascending key order is
					// returned. An empty list gives null.
					if (instances.Count > 0)
					{
						OBDELIXCustomTaskPaneInstance p = instances.GetValueList()[0] as OBDELIXCustomTaskPaneInstance;
						return p;
					}
				}
				finally
				{
					if (x != 0)
						System.Runtime.InteropServices.Marshal.Release((IntPtr)x);				
				}
				return null;
			}		
		}

		/// <summary>
		/// Returns the initial width of a custom task pane (as set at design-time) or sets the width of all task pane instances at run-time.
		/// </summary>
		[DefaultValue(0)]
		[Description("Returns the initial width of a custom task pane (as set at design-time) or sets the width of all task pane instances at run-time.")]
		[Browsable(true)]
		public int Width
		{
			get{return this.width;}

			set 
			{
				if (value >= 0)
				{
					this.width = value;
					if (IsConnected) 
					{
						foreach (long hwnd in instances.GetKeyList()) 
						{
							try 
							{
								if ((instances[hwnd] as OBDELIXCustomTaskPaneInstance).Width != value)
									(instances[hwnd] as OBDELIXCustomTaskPaneInstance).Width = value;	
							}
							catch {}
						}
					}
				}
			}
		}

		/// <summary>
		/// Returns the initial dock position of a custom task pane (as set at design-time) or sets the dock position of all task pane instances at run-time.
		/// </summary>
		[DefaultValue(ADXCTPDockPosition.ctpDockPositionRight)]
		[Description("Returns the initial dock position of a custom task pane (as set at design-time) or sets the dock position of all task pane instances at run-time.")]
		[Browsable(true)]
		public ADXCTPDockPosition DockPosition
		{
			get{return this.dockPosition;}

			set 
			{
				try 
				{
					this.dockPosition = value;
					if (IsConnected) 
					{
						// The adapter's DockPosition setter does nothing while lockUpdates is
						// true, and otherwise takes the lock itself for the write.
						foreach (long hwnd in instances.GetKeyList()) 
						{
							try 
							{
								if ((instances[hwnd] as OBDELIXCustomTaskPaneInstance).DockPosition != value)
									(instances[hwnd] as OBDELIXCustomTaskPaneInstance).DockPosition = value;	
							}
							catch {}
						}
					}
				}
				finally {this.lockUpdates = false;}
			}
		}

		/// <summary>
		/// Returns the initial dock position restriction of a custom task pane (as set at design-time) or sets the dock position restriction of all task pane instances at run-time.
		/// </summary>
		[DefaultValue(ADXCTPDockPositionRestrict.ctpDockPositionRestrictNone)]
		[Description("Returns the initial dock position restriction of a custom task pane (as set at design-time) or sets the dock position restriction of all task pane instances at run-time.")]
		[Browsable(true)]
		public ADXCTPDockPositionRestrict DockPositionRestrict
		{
			get{return this.dockPositionRestrict;}

			set 
			{
				this.dockPositionRestrict = value;
				if (IsConnected) 
				{
					foreach (long hwnd in instances.GetKeyList())
					{
						try 
						{
							if ((instances[hwnd] as OBDELIXCustomTaskPaneInstance).DockPositionRestrict != value)
								(instances[hwnd] as OBDELIXCustomTaskPaneInstance).DockPositionRestrict = value;
						}
						catch {}
					}
				}
			}
		}

		[Browsable(false)]
		[DefaultValue(false)]
		public bool IsConnected
		{
			get 
			{
				// Once the pane is connected, the flag turns false automatically when the list
				// empties and stays false until the next Connect.
				if (isConnectedPane)
					isConnectedPane = instances.Count > 0;
				return isConnectedPane;
			}
		}

		/// <summary>
		/// Gets the collection the task pane belongs to.
		/// </summary>
		[Browsable(false)]
		public OBDELIXTaskPaneCollection Collection
		{
			get{return this.collection;}
		}

		/// <summary>
		/// Called by the owning collection. Dispose uses the stored reference to remove this pane
		/// from that collection.
		/// </summary>
		internal void SetCollection(OBDELIXTaskPaneCollection collection)
		{
			this.collection = collection;
		}

		/// <summary>
		/// Disposes every adapter, which deletes its host pane, and releases each key's reference.
		/// The finally block clears the list even if something throws.
		/// </summary>
		internal void Delete()
		{
			try
			{
				if (IsConnected) 
				{
					foreach (long key in instances.GetKeyList()) 
					{							
						try 
						{
							(instances[key] as IADXCustomTaskPaneInstanceAdapter).AsDisposable.Dispose();
						}
						catch{}
						
						// Key 0 stands for a pane without a window and holds no COM reference, so
						// it is not released.
						if (key != 0)						
							System.Runtime.InteropServices.Marshal.Release((IntPtr)key);							
					}

				}				
			}
			finally 
			{
				instances.Clear();
			}
		}

		/// <summary>
		/// Releases the reference for any nonzero key passed in, disposes the adapter if the key is
		/// stored, then removes the entry. All errors are swallowed.
		/// </summary>
		internal void DeleteByKey(long hwnd)
		{
			try
			{
				if (instances.Contains(hwnd))
				{
					try {(instances[hwnd] as IADXCustomTaskPaneInstanceAdapter).AsDisposable.Dispose();}
					catch{}
				}

				if (hwnd != 0)						
					System.Runtime.InteropServices.Marshal.Release((IntPtr)hwnd);							

				instances.Remove(hwnd);
			}
			catch{}
		}

		/// <summary>
		/// Factory for the per-window wrapper. The default adapter throws a COMException if the
		/// pane's content control is not a UserControl.
		/// </summary>
		protected virtual OBDELIXCustomTaskPaneInstance CreateCustomTaskPaneInstance(object pane, bool state)
		{
			return new OBDELIXCustomTaskPaneInstanceAdapter(this, pane as CustomTaskPane, state);
		}

		/// <summary>
		/// Returns null for anything that is not a CustomTaskPane, which makes Connect return null
		/// without storing anything.
		/// </summary>
		protected virtual CustomTaskPane CastCustomTaskPane(object paneObj)
		{
			if (paneObj is CustomTaskPane)
				return paneObj as CustomTaskPane;
			else
				return null;
		}

		/// <summary>
		/// The key is the IUnknown of pane.Window, or 0 when the pane has no window, and the
		/// reference obtained here is kept by the list entry. If building the adapter fails, the
		/// host pane is deleted and the wrapping exception is caught by the outer catch, so the
		/// caller receives null.
		/// </summary>
		internal OBDELIXCustomTaskPaneInstance Connect(object paneObj)
		{
			OBDELIXCustomTaskPaneInstance instance = null;
			CustomTaskPane pane = CastCustomTaskPane(paneObj);
			if (pane != null)
			{
				try 
				{
					long hwnd = 0;
					if (pane.Window != null)
						hwnd = System.Runtime.InteropServices.Marshal.GetIUnknownForObject(pane.Window).ToInt64();

					try 
					{
						instance = CreateCustomTaskPaneInstance(pane, this.visible);						
					}
					catch (Exception exc)
					{
						try {pane.Delete();}
						catch{}
						throw new Exception("Invalid type.", exc);
					}

					// Assigning through the indexer replaces any entry that already has the same
					// key.
					instances[hwnd] = instance;
					instance.DockPosition = dockPosition;
					instance.DockPositionRestrict = dockPositionRestrict;

					// A zero size leaves the host's default size in place.
					if (height > 0)
						instance.Height = this.height;
					if (width > 0)
						instance.Width = this.width;
					AddEvents(instance as IADXCustomTaskPaneInstanceAdapter);
				}
				catch {}
				// Set whenever the object was a CustomTaskPane, even if the setup failed.
				// IsConnected turns it back to false if the list is still empty.
				this.isConnectedPane = true;
			}
			return instance;
		}

		/// <summary>
		/// The delegates are passed as object, and the adapter casts them and subscribes them to
		/// the COM pane's events.
		/// </summary>
		protected virtual void AddEvents(IADXCustomTaskPaneInstanceAdapter instance)
		{
			instance.AddEvents(
				new _CustomTaskPaneEvents_DockPositionStateChangeEventHandler(OnDockPositionStateChange),
				new _CustomTaskPaneEvents_VisibleStateChangeEventHandler(OnVisibleStateChange));
		}
		
		/// <summary>
		/// Returns true only when an entry exists for parent and its pane still reports the same
		/// window. If the pane's window differs or cannot be read, the adapter is disposed and the
		/// entry removed. If the window is null, the entry is removed without disposing. Both of
		/// these cases return false.
		/// </summary>
		internal bool IsTaskPaneAdded(object parent)
		{
			if (parent != null)
			{
				long hwnd = 0;
				try
				{
					hwnd = System.Runtime.InteropServices.Marshal.GetIUnknownForObject(parent).ToInt64();
					if (instances.ContainsKey(hwnd))
					{
						bool toRemove = false;
						bool toContinue = true;
						OBDELIXCustomTaskPaneInstance instance = (instances[hwnd] as OBDELIXCustomTaskPaneInstance);						
						try
						{
							if (instance.Window != null)
							{
								if (System.Runtime.InteropServices.Marshal.GetIUnknownForObject(instance.Window).ToInt64() != hwnd)
									toRemove = true;
								else
									toContinue = false;
							}
						}
						catch {toRemove = true;}
						
						if (toContinue)
						{
							try 
							{
								if (toRemove) {(instances[hwnd] as IADXCustomTaskPaneInstanceAdapter).AsDisposable.Dispose();}
							}
							catch{}	
							
							if (hwnd != 0)
								System.Runtime.InteropServices.Marshal.Release((IntPtr)hwnd);
								
							instances.Remove(hwnd);
						}
						
						return !toContinue;
					}
					return false;
				}
				finally 
				{
					if (hwnd != 0)
						System.Runtime.InteropServices.Marshal.Release((IntPtr)hwnd);
				}

			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// With a null window, the stored visibility is reapplied to every instance. Otherwise, in
		/// taskbar mode each pane is synced to its stored flag. In the other mode every other
		/// window's pane is hidden and the given window's pane gets its stored visibility.
		/// </summary>
		internal void Update(object window)
		{
			long hwnd = 0;
			try 
			{				
				if (window == null)
				{
					this.lockUpdates = true;					
					foreach (long key in instances.GetKeyList()) 
					{						
						(instances[key] as IADXCustomTaskPaneInstanceAdapter).ApplyVisibility();
					}
				}
				else
				{
					if (this.AsCTP.AddinModule.ShowWindowsInTaskbar)
					{
						this.lockUpdates = true;					

						System.IntPtr pUnk = System.Runtime.InteropServices.Marshal.GetIUnknownForObject(window);	
	
						hwnd = pUnk.ToInt64();

						// InstancesList is a snapshot array, so removing dead entries inside the
						// loop does not break the enumeration.
						foreach (long key in this.AsCTP.InstancesList) 
						{								
							IADXCustomTaskPaneInstanceAdapter pis = instances[key] as IADXCustomTaskPaneInstanceAdapter;
							try 
							{								
								bool oldVis = pis.VisibleInternal;								
								if (oldVis != pis.Visibility)
									pis.VisibleInternal = pis.Visibility;
							}
							catch //dead object
							{
								// A pane that throws is treated as dead. It is released, disposed,
								// its key's reference released, and its entry removed.
								pis.ReleasePane();
								pis.AsDisposable.Dispose();
								if (key != 0)
									System.Runtime.InteropServices.Marshal.Release((IntPtr)key);
								instances.Remove(key);
							}
						}
						// Returning still runs the finally block, which clears the lock and
						// releases the window pointer.
						return;
					}
				
					this.lockUpdates = true;					
					System.IntPtr windowUnk = System.Runtime.InteropServices.Marshal.GetIUnknownForObject(window);	
	
					hwnd = windowUnk.ToInt64();

					foreach (long key in this.AsCTP.InstancesList) 
						if (hwnd != key)
						{				
							IADXCustomTaskPaneInstanceAdapter pis = instances[key] as IADXCustomTaskPaneInstanceAdapter;
							try 
							{
								// VisibleInternal only hides the pane and keeps the stored
								// Visibility, so the pane can be restored when that window becomes
								// active.
								pis.VisibleInternal = false;
							}
							catch //dead object
							{
								pis.ReleasePane();
								pis.AsDisposable.Dispose();
								if (key != 0)
									System.Runtime.InteropServices.Marshal.Release((IntPtr)key);
								instances.Remove(key);
							}
						}

					if (instances.ContainsKey(hwnd))
					{						
						(instances[hwnd] as IADXCustomTaskPaneInstanceAdapter).ApplyVisibility();
					}
					
				}
			}
			finally 
			{
				this.lockUpdates = false;
				if (hwnd != 0)
					System.Runtime.InteropServices.Marshal.Release((IntPtr)hwnd);
			}
		}

		OBDELIXAddinModule ICustomTaskPane.AddinModule
		{
			set {this.addinModule = value;}
			get {return this.addinModule;}
		}

		/// <summary>
		/// Returns a copy of the keys, so callers can remove entries while they iterate.
		/// </summary>
		long[] ICustomTaskPane.InstancesList
		{
			get 
			{
				long[] result = new long[this.instances.GetKeyList().Count];
				this.instances.GetKeyList().CopyTo(result, 0);
				return result;
			}
		}

		/// <summary>
		/// Records the desired state only and does not touch the pane. The change takes effect at
		/// the next ApplyVisibility call, through Update.
		/// </summary>
		internal void ChangeVisibilityFlag(object window, bool state)
		{	
			long hwnd = 0;
			try 
			{
				hwnd = System.Runtime.InteropServices.Marshal.GetIUnknownForObject(window).ToInt64();
				if (instances.ContainsKey(hwnd))
				{
					(instances[hwnd] as IADXCustomTaskPaneInstanceAdapter).Visibility = state;
				}
			}
			catch {}
			finally 
			{
				if (hwnd != 0)
					System.Runtime.InteropServices.Marshal.Release((IntPtr)hwnd);
			}
		}

		/// <summary>
		/// Exposed so the nested adapters read and set the same guard as this class.
		/// </summary>
		bool ICustomTaskPane.LockUpdates
		{
			set {this.lockUpdates = value;}
			get {return this.lockUpdates;}
		}

		/// <summary>
		/// Exceptions thrown by a subscriber are wrapped and passed to the add-in module's DoError
		/// instead of propagating back to the host.
		/// </summary>
		private void OnDockPositionStateChange(CustomTaskPane taskPane)
		{
			if ((dockPositionStateChangeHandler != null) && (!this.inUse))
			{
				this.inUse = true;
				try 
				{
					dockPositionStateChangeHandler((OBDELIXTaskPane)this, taskPane);
				}
				catch(Exception e)
				{
					addinModule.DoError(this, OBDELIXExternalException.Wrap(e));
				}
				finally {this.inUse = false;}
			}
		}

		/// <summary>
		/// The keys are window pointers, so the entry is found by comparing the IUnknown pointer
		/// value of each adapter's pane with that of the given pane. ReleasePane nulls the pane
		/// first, so the following Dispose does not delete the host pane.
		/// </summary>
		internal void RemovePaneRegistration(CustomTaskPane pane)
		{
			long key2;
			long indx = -1;
			long hwnd = 0;
			try
			{
				hwnd = System.Runtime.InteropServices.Marshal.GetIUnknownForObject(pane).ToInt64();
				foreach (long key in this.AsCTP.InstancesList)
				{
					key2 = 0;
					try 
					{
						key2 = System.Runtime.InteropServices.Marshal.GetIUnknownForObject((instances[key] as IADXCustomTaskPaneInstanceAdapter).CTP).ToInt64();
						if (hwnd == key2)
						{
							// indx starts at -1 as the not-found marker. Key 0 is still accepted,
							// because the test is indx >= 0.
							indx = key;
							break;
						}
					}
					finally 
					{
						if (key2 != 0)
							System.Runtime.InteropServices.Marshal.Release((IntPtr)key2);
					}
				}

				if (indx >= 0)
				{
					IADXCustomTaskPaneInstanceAdapter tpinst = instances[indx] as IADXCustomTaskPaneInstanceAdapter;
					tpinst.ReleasePane();
					tpinst.AsDisposable.Dispose();

					System.Runtime.InteropServices.Marshal.Release((IntPtr)indx);

					instances.Remove(indx);
				}
			}
			catch {}
			finally {if (hwnd != 0) System.Runtime.InteropServices.Marshal.Release((IntPtr)hwnd);}
		}
		
		/// <summary>
		/// Uses the same pane-identity search as RemovePaneRegistration and copies pane.Visible
		/// into the stored flag, so a change made in the host is remembered for later Update calls.
		/// </summary>
		private void ChangePaneVisibility(CustomTaskPane pane)
		{
			long key2;
			long indx = -1;
			long hwnd = 0;
			try
			{
				hwnd = System.Runtime.InteropServices.Marshal.GetIUnknownForObject(pane).ToInt64();
				foreach (long key in this.AsCTP.InstancesList)
				{
					key2 = 0;
					try 
					{
						key2 = System.Runtime.InteropServices.Marshal.GetIUnknownForObject((instances[key] as IADXCustomTaskPaneInstanceAdapter).CTP).ToInt64();
						if (hwnd == key2)
						{
							indx = key;
							break;
						}
					}
					finally 
					{
						if (key2 != 0)
							System.Runtime.InteropServices.Marshal.Release((IntPtr)key2);
					}
				}

				if (indx >= 0)
				{					
					(instances[indx] as IADXCustomTaskPaneInstanceAdapter).Visibility = pane.Visible;
				}
			}
			catch {}
			finally {if (hwnd != 0) System.Runtime.InteropServices.Marshal.Release((IntPtr)hwnd);}
		}

		private void OnVisibleStateChange(CustomTaskPane taskPane)
		{
			if (!this.lockUpdates)
			{
				// Only changes that do not come from this code are recorded. A pane with a window,
				// or any pane under Excel or PowerPoint, has its visibility stored. Otherwise the
				// pane's registration is dropped. The subscriber event below is raised regardless
				// of the lock.
				if (taskPane.Window != null || AsCTP.AddinModule.HostType == OBDELIXOfficeHostApp.ohaExcel || AsCTP.AddinModule.HostType == OBDELIXOfficeHostApp.ohaPowerPoint)
					ChangePaneVisibility(taskPane);
				else
					this.RemovePaneRegistration(taskPane);
			}

			if ((visibleStateChangeHandler != null) && (!this.inUse))
			{
				this.inUse = true;
				try 
				{
					visibleStateChangeHandler((OBDELIXTaskPane)this, taskPane);
				}
				catch(Exception e)
				{
					addinModule.DoError(this, OBDELIXExternalException.Wrap(e));
				}
				finally {this.inUse = false;}
			}
		}

		/// <summary>
		/// Called once per adapter when its UserControl is disposed. It does nothing when no add-in
		/// module is set.
		/// </summary>
		protected void DoDisposeContentControl(OBDELIXCustomTaskPaneInstance instance)
		{
			if (this.addinModule != null)
				this.addinModule.DoDisposeContentControl(this, instance);
		}

		/// <summary>
		/// Returns an ICustomTaskPane COM facade.
		/// </summary>
		[Browsable(false)]
		public ICustomTaskPane AsCTP
		{
			// Returns this object so callers can reach the explicit ICustomTaskPane members.
			get
			{
				return this;
			}
		}
		#pragma warning restore 169	

		/// <summary>
		/// For internal use only - don't use.
		/// </summary>
		[ComVisible(false)]
		public abstract class OBDELIXCustomTaskPaneInstance
		{
			/// <summary>
			/// Public per-window view of one pane. The adapter's getters return fallbacks such as
			/// null, -1, an empty string or false when the COM call fails.
			/// </summary>
			public abstract OBDELIXTaskPane Parent 
			{
				get;
			}
			
			public abstract object Window
			{
				get;
			}

			public abstract object Control
			{
				get;
			}

			public abstract ADXCTPDockPosition DockPosition
			{
				get;
				
				set;
			}

			public abstract ADXCTPDockPositionRestrict DockPositionRestrict
			{
				get;
				
				set;
			}

			public abstract int Height
			{
				get;
				
				set;
			}

			public abstract string Title
			{
				get;
			}


			public abstract bool Visible
			{
				get;
				
				set;
			}

			public abstract int Width
			{
				get;
				
				set;
			}
		}

		/// <summary>
		/// For internal use only - don't use.
		/// </summary>
		[ComVisible(false)]
		public interface IADXCustomTaskPaneInstanceAdapter
		{
			/// <summary>
			/// The two handlers arrive as object and are cast by the implementation to the pane's
			/// COM event delegate types.
			/// </summary>
			void AddEvents(object dockPositionStateChange, object visibleStateChange);
			System.IDisposable AsDisposable {get;}
			object CTP {get;}		
			/// <summary>
			/// VisibleInternal writes only the pane. VisibleRuntime writes both the pane and the
			/// stored flag. Visibility holds only the stored flag. ApplyVisibility copies the
			/// stored flag to the pane.
			/// </summary>
			bool VisibleInternal {set; get;}
			bool VisibleRuntime {set; get;}
			bool Visibility {set; get;}
			void ApplyVisibility();
			void ReleasePane();
			void Delete();
		}

		private class OBDELIXCustomTaskPaneInstanceAdapter : OBDELIXCustomTaskPaneInstance, IADXCustomTaskPaneInstanceAdapter , IDisposable
		{
			private bool disposed = false;
			private bool disposedControl = false;

			private OBDELIXTaskPane parent = null;
			private CustomTaskPane pane = null;
			private bool visibility = false;

			/// <summary>
			/// Subscribes to the UserControl's Disposed event so the parent is told when the
			/// content goes away. A content control that is not a UserControl makes construction
			/// throw.
			/// </summary>
			internal OBDELIXCustomTaskPaneInstanceAdapter(OBDELIXTaskPane parent, CustomTaskPane pane, bool visibility)
			{
				this.parent = parent;
				this.pane = pane;
				this.visibility = visibility;

				if (pane.ContentControl is System.Windows.Forms.UserControl)
					((pane.ContentControl as System.Windows.Forms.UserControl) as Component).Disposed += new EventHandler(this.DisposeContentControl);
				else
					throw new System.Runtime.InteropServices.COMException("The 'ContentControl' of the '" + pane.Title + "' task pane doesn't inherit the UserControl class.");
			}

			void IDisposable.Dispose()
			{
				// The host pane is deleted at most once. If Delete throws, the exception leaves
				// Dispose with the flag already set, so it is not retried.
				if(!disposed)
				{
					disposed = true;
					AsPaneAdapter.Delete();
				}
				GC.SuppressFinalize(this);
			}

			void IADXCustomTaskPaneInstanceAdapter.AddEvents(object dockPositionStateChange, object visibleStateChange)
			{
				pane.DockPositionStateChange += (_CustomTaskPaneEvents_DockPositionStateChangeEventHandler)dockPositionStateChange;
				pane.VisibleStateChange += (_CustomTaskPaneEvents_VisibleStateChangeEventHandler)visibleStateChange;
			}

			private void DisposeContentControl(object sender, EventArgs e)
			{
				// The disposedControl flag makes sure the parent is notified only once per
				// adapter.
				if(!this.disposedControl)
				{
					this.disposedControl = true;
					this.parent.DoDisposeContentControl(this);
				}
			}

			System.IDisposable IADXCustomTaskPaneInstanceAdapter.AsDisposable{get {return this;}}
			object IADXCustomTaskPaneInstanceAdapter.CTP {get {return this.pane;}}
			
			// Abstract properties
			public override OBDELIXTaskPane Parent
			{
				get{return this.parent;}
			}

			public override object Window
			{
				get	
				{
					// After ReleasePane the pane is null, and the resulting exception is caught,
					// so the getter returns null.
					try 
					{
						return this.pane.Window;
					}
					catch{return null;}
				}
			}

			public override object Control
			{
				get	
				{
					try 
					{
						return this.pane.ContentControl;
					}
					catch{return null;}
				}
			}

			public override ADXCTPDockPosition DockPosition
			{
				get	{return this.pane.DockPosition;}
				
				set 
				{
					// Skipped entirely while the lock is held. Otherwise the lock is held during
					// the write, so a VisibleStateChange raised meanwhile skips the bookkeeping in
					// OnVisibleStateChange.
					if (!this.parent.AsCTP.LockUpdates)
					{
						this.parent.AsCTP.LockUpdates = true;
						try 
						{
							this.pane.DockPosition = value;
						}
						finally {this.parent.AsCTP.LockUpdates = false;}
					}
				}
			}

			public override ADXCTPDockPositionRestrict DockPositionRestrict
			{
				get
				{
					try 
					{
						return this.pane.DockPositionRestrict;
					}
					catch{return ADXCTPDockPositionRestrict.ctpDockPositionRestrictNone;}
				}
				
				set 
				{
					try 
					{
						this.pane.DockPositionRestrict = value;
					}
					catch{}
				}
			}

			public override int Height
			{
				get
				{
					try 
					{
						// Returns -1 when the pane cannot be read. Width uses the same fallback.
						return this.pane.Height;
					}
					catch{return -1;}
				}
				
				set{try {this.pane.Height = value;}catch{}}
			}

			public override string Title
			{
				get{try {return this.pane.Title;}catch{return string.Empty;}}
			}

			public override bool Visible
			{
				get{try {return this.pane.Visible;}catch{return false;}}
				
				set
				{
					// Skipped while the lock is held. The stored flag is updated in the finally
					// block, even when the write to the pane fails.
					if (!this.parent.AsCTP.LockUpdates)
					{
						this.parent.AsCTP.LockUpdates = true;
						try 
						{
							try 
							{
								this.pane.Visible = value;	
							}
							catch{}
						}
						finally 
						{
							this.visibility = value;
							this.parent.AsCTP.LockUpdates = false;
						}
					}
				}
			}

			bool IADXCustomTaskPaneInstanceAdapter.VisibleInternal
			{
				// There is no try block here, so failures reach the caller. Update relies on this
				// to detect dead panes.
				get{return this.pane.Visible;}
				
				set{this.pane.Visible = value;	}
			}

			bool IADXCustomTaskPaneInstanceAdapter.VisibleRuntime
			{
				get{return this.pane.Visible;}
				
				set
				{
					this.pane.Visible = value;	
					this.visibility = value;
				}
			}

			bool IADXCustomTaskPaneInstanceAdapter.Visibility
			{
				get{return this.visibility;}
				
				set{this.visibility = value;}
			}

			void IADXCustomTaskPaneInstanceAdapter.ApplyVisibility()
			{				
				// Errors are swallowed, so reapplying the stored visibility to a dead pane has no
				// effect.
				try 
				{
					AsPaneAdapter.VisibleInternal = this.visibility;
				}
				catch{}
			}

			public override int Width
			{
				get
				{
					try 
					{
						return this.pane.Width;
					}
					catch{return -1;}
				}
				
				set{try {this.pane.Width = value;}catch{}}
			}

			void IADXCustomTaskPaneInstanceAdapter.ReleasePane()
			{
				// Releases the COM pane without deleting it in the host. Afterwards Delete and
				// Dispose find pane null and skip it.
				try 
				{
					if (pane != null)
					{
						Globals.ReleaseComObject(this.pane);
						this.pane = null;
					}
				}
				catch{}
			}

			void IADXCustomTaskPaneInstanceAdapter.Delete()
			{				
				if (this.pane!=null)
				{
					// The pane is released and nulled even when the host's Delete throws, and the
					// exception still propagates.
					try 
					{
						this.pane.Delete();
					}
					finally 
					{
						Globals.ReleaseComObject(this.pane);
						this.pane = null;
					}				
				}
			}

			/// <summary>
			/// Typed as the interface so the explicit implementations, such as Delete and
			/// VisibleInternal, can be called from inside the class.
			/// </summary>
			internal IADXCustomTaskPaneInstanceAdapter AsPaneAdapter
			{
				get{return this;}
			}
		}
	}
}
