/*
 * Wraps one Office command bar button. Each property reads and writes the live ICommandBarButton
 * while IsConnected, and otherwise uses a cached field. InitButton later pushes those cached
 * values onto the button, after UpdateControlObj or a successful UpdateProperties. Connect
 * attaches OnButtonClick to the COM Click event. A click whose tag matches this control raises
 * Click; the shared inUse flag blocks re-entry, and handler exceptions go to AddinModule.DoError.
 * PutImage draws an image from this control's ImageList, or else from the add-in module's Images,
 * onto the button face. It sets Picture and Mask through GDI and OleCreatePictureIndirect, or,
 * when Picture cannot be read, uses the clipboard and PasteFace, with the parent bar's protection
 * lifted for the whole step.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing.Design;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Collections.Generic;
namespace ObroVik.MSO
{
	#region OBDELIXCommandBarButton

	[
	ComVisible(false),
	DesignerAttribute(typeof(OBDELIXCommandBarButtonDesigner)),
	ToolboxItem(false),
	DesignTimeVisible(false)
	]
	public sealed class OBDELIXCommandBarButton: OBDELIXCommandBarControl
	{
		public OBDELIXCommandBarButton(System.ComponentModel.IContainer container)
			: base(container)
		{
			InitializeComponent();
		}

		public OBDELIXCommandBarButton()
		{
			InitializeComponent();
		}

		#region Component Designer generated code
		protected override void Dispose(bool disposing)
		{
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
		}
		#endregion

		#region Events
		[Description("Occurs when the user clicks the button.") ]
		public event OBDELIXClick_EventHandler Click;
		#endregion

		#region Private and Internal Members

		/// <summary>
		/// The live COM button, or null when not connected; ControlObj returns this field.
		/// </summary>
		private ICommandBarButton button = null;
		private int faceId = 0;
		private OBDELIXMsoCommandBarButtonHyperlinkType hyperlinkType = OBDELIXMsoCommandBarButtonHyperlinkType.obdelixMsoCommandBarButtonHyperlinkNone;
		private string shortcutText = "";
		private OBDELIXMsoButtonState state = OBDELIXMsoButtonState.obdelixMsoButtonUp;
		private OBDELIXMsoButtonStyle style = OBDELIXMsoButtonStyle.obdelixMsoButtonCaption;
		private bool builtInFace = true;
		/// <summary>
		/// -1 means no image, and PutImage then draws nothing.
		/// </summary>
		private int image = -1;
		private ImageList imageList = null;
		private Color imageTransparent = Color.Transparent;
		private bool disableStandardAction = false;
		/// <summary>
		/// Re-entry guard shared by DoClick and OnButtonClick: a Click raised while a handler is
		/// still running is dropped, not nested.
		/// </summary>
		private bool inUse = false;

		#endregion

		#region Public properties

		[Browsable(true), 
		DefaultValue(-1), 
		TypeConverter(typeof(AdvancedImageIndexConverter)),
		Editor(typeof(OBDELIXImageIndexEditor), typeof(UITypeEditor)),
		Description("Returns or sets the bitmap displayed on the button.")]
		public int Image
		{
			get { return this.image; }
			set 
			{ 
				try 
				{
					// Values below -1 are ignored without error, and the empty catch also hides
					// COM failures from PutImage or Width.
					if ( value >= -1 ) 
					{
						this.image = value;
						if ( this.IsConnected )
						{
							this.PutImage();
							// Width is raised by one and then lowered by one, so it ends where it
							// started; the only result is the two writes to the live button after
							// the new face.
							this.button.Width = this.button.Width + 1;
							this.button.Width = this.button.Width - 1;
						}
					}
				} 
				catch{}
			}
		}

		[Browsable(true), 
		Description("Returns or sets the button image color to be transparent when the bitmap is drawn.")]
		public Color ImageTransparentColor
		{
			get { return this.imageTransparent; }
			set { this.imageTransparent = value; }
		}

		[Browsable(true), 
		DefaultValue(null),
		RefreshProperties(System.ComponentModel.RefreshProperties.Repaint), 
		Description("An ImageList component providing images for command bar buttons.")]
		public ImageList ImageList
		{
			get { return this.imageList; }
			set 
			{
				this.imageList = value; 
				if ( this.imageList == null )
				{
					// Setting Image to -1 through the property means a connected button runs
					// PutImage, which returns at once because Image is -1.
					this.Image = -1;
				}	 
			}
		}

		[Browsable(true), 
		DefaultValue(0),
		Description("Returns or sets the ID number for the face (built-in image) of a command bar button control." )]
		public int FaceID
		{
			get 
			{ 
				if ( this.IsConnected )
				{
					// While connected, the value comes from Office and may differ from the cached
					// faceId.
					return this.button.FaceId;
				}
				return this.faceId;
			}
			set 
			{ 
				try 
				{	
					if ( value >= 0 )
					{		
						if ( this.IsConnected  )
						{
							// The button is written before the cache. If the COM write throws, the
							// catch skips the cache update and faceId keeps its old value. The
							// other setters here follow the same order.
							this.button.FaceId = value;
						}
						this.faceId = value;
					}
				} 
				catch{}
			}
		}

		[Browsable(true), 
		DefaultValue(false),
		Description("For built-in buttons, disables the action specified by the Id property.")]
		public bool DisableStandardAction
		{
			get { return this.disableStandardAction; }
			set { this.disableStandardAction = value; }
		}

		[Browsable(true), 
		DefaultValue(OBDELIXMsoCommandBarButtonHyperlinkType.obdelixMsoCommandBarButtonHyperlinkNone),
		Description("Returns or sets the type of hyperlink associated with the command bar button.")]
		public OBDELIXMsoCommandBarButtonHyperlinkType HyperlinkType
		{
			get 
			{ 
				if ( this.IsConnected )
				{
					return this.button.HyperlinkType;
				}
				return this.hyperlinkType;
			}
			set 
			{ 
				try 
				{
					if ( this.IsConnected )
					{
						this.button.HyperlinkType = value;
					}
					this.hyperlinkType = value;
				} 
				catch{}
			}
		}

		[Browsable(true), 
		DefaultValue(""),
		Editor(typeof(OBDELIXShortcutEditor), typeof(UITypeEditor)),
		Description("Returns or sets the shortcut key text displayed next to a button control when the button appears on a menu, submenu, or shortcut menu.")]
		public string ShortcutText
		{
			get 
			{ 
				if ( this.IsConnected )
				{
					return this.button.ShortcutText;
				}
				return this.shortcutText;
			}
			set 
			{ 
				try 
				{ 
					if ( value != null )
					{
						// Example: "CTRL+SHIFT+F5", with CTRL found at 0, gives tail "Ctrl+" and
						// text "+SHIFT+F5". SHIFT is then removed, giving "Ctrl+Shift+" and
						// "++F5". Keeping only letters and digits leaves "F5", so the result is
						// "Ctrl+Shift+F5". Modifiers always come out in the order Ctrl, Shift,
						// Alt, and only the first match of each is removed.
						this.shortcutText = value.Trim();

						if ( this.shortcutText != string.Empty )
						{
						
							int pos = 0;
							string tail = string.Empty;
						
							pos = Globals.IndexOfOBDELIXString(this.shortcutText, "CTRL") ;
							if ( pos >= 0 ) 
							{
								tail += "Ctrl+"; 
								this.shortcutText = this.shortcutText.Remove(pos, 4);
							}
							pos = Globals.IndexOfOBDELIXString(this.shortcutText, "SHIFT") ;
							if ( pos >= 0 ) 
							{
								tail += "Shift+"; 
								this.shortcutText = this.shortcutText.Remove(pos, 5);
							}
							pos = Globals.IndexOfOBDELIXString(this.shortcutText, "ALT") ;
							if ( pos >= 0 ) 
							{
								tail += "Alt+"; 
								this.shortcutText = this.shortcutText.Remove(pos, 3);
							}
							this.shortcutText = Globals.ToUpperOBDELIXString(this.shortcutText);
							for(int i = 0; i < this.shortcutText.Length; i++) 
							{ 
								if(Char.IsLetterOrDigit(this.shortcutText[i])) 
								{ 
									tail += this.shortcutText[i]; 
								} 
							} 
							this.shortcutText = tail; 
						}
					
					}
					else
					{
						// A null value becomes empty. An empty or blank value stays empty after
						// Trim and is still sent to a connected button.
						this.shortcutText = string.Empty;
					}
					if ( this.IsConnected  )
					{
						this.button.ShortcutText = this.shortcutText;
					}
				} 
				catch{}
			}
		}

		/// <summary>
		/// The normalized cached text, which never reads the live button; InitButton relies on this
		/// field, not on the property.
		/// </summary>
		internal string _ShortcutText
		{
			get { return this.shortcutText; }
		}

		[Browsable(true),
		DefaultValue(OBDELIXMsoButtonState.obdelixMsoButtonUp), 
		Description("Returns or sets the state of the command bar button control.")]
		public OBDELIXMsoButtonState State
		{
			get 
			{ 
				if ( this.IsConnected )
				{
					return this.button.State;
				}
				return this.state;
			}
			set 
			{ 
				try 
				{ 
					if ( this.IsConnected )
					{
						this.button.State = value;
					}
					this.state = value;
				} 
				catch{}
			}
		}

		[Browsable(true),
		DefaultValue(OBDELIXMsoButtonStyle.obdelixMsoButtonCaption), 
		Description("Returns or sets the way the command bar button control is displayed.")]
		public OBDELIXMsoButtonStyle Style
		{
			get 
			{ 
				if ( this.IsConnected )
				{
					return this.button.Style;
				}
				return this.style;

			}
			set 
			{ 
				try 
				{
					if ( this.IsConnected )
					{
						this.button.Style = value;
					}
					this.style = value;
				} 
				catch{}
			}
		}

		[DefaultValue(true), 
		Browsable(false)]
		public bool BuiltInFace
		{
			get 
			{
				if ( this.IsConnected )
				{
					return this.button.BuiltInFace;
				}
				return this.builtInFace;
			}
			set 
			{ 
				try 
				{ 
					if ( this.IsConnected )
					{
						this.button.BuiltInFace = value;
					}
					this.builtInFace = value;
				} 
				catch{}
			}
		}

		#endregion

		#region Hidden properties

		[Browsable(false), 
		DefaultValue(null)]
		public override object ControlObj
		{
			get { return this.button; }
			set 
			{ 
				// Assigning an Office object reconnects through Connect, which detaches any
				// earlier button first.
				this.Connect(value);
			}
		}

		#endregion

		#region Internal methods

		/// <summary>
		/// Raises Click directly, with no tag check and no handled flag. Exceptions are wrapped and
		/// reported to the add-in module, not thrown.
		/// </summary>
		internal void DoClick()
		{
			if ( this.Click != null && !this.inUse )
			{
				this.inUse = true;
				try 
				{ 
					try 
					{ 
						this.Click(this); 
					} 
					catch (Exception e) 
					{  
						this.AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
					}
				} 
				finally
				{
					this.inUse = false;
				}
			}
		}

		#endregion

		#region Private methods

		void OnButtonClick(ICommandBarButton button, ref bool handled)
		{
			handled = false;
			
			// Only clicks whose Tag equals this control's _ControlTag are handled. handled is set
			// from DisableStandardAction before the handlers run, so a handler cannot change it.
			if ( this.Click != null && button.Tag == this._ControlTag && !this.inUse )
			{
				this.inUse = true;
				handled = this.DisableStandardAction; 
				
				try 
				{ 
					try 
					{ 
						this.Click(this); 
					} 
					catch (Exception e) 
					{  
						this.AddinModule.DoError(this, OBDELIXExternalException.Wrap(e));
					}
				} 
				finally
				{
					this.inUse = false;
				}
			}
			// The button passed in is released in every case, including clicks that do not match
			// the tag.
			Globals.ReleaseComObject(button);
		}


		#endregion

		#region Override methods

		protected override void Connect(object button)
		{
			if ( this.button != null )
			{
				this.Disconnect();
			}
			
			base.Connect(button);

			// An object that is not an ICommandBarButton leaves button null, so no click handler
			// is attached, even though base.Connect has already run.
			this.button = button as ICommandBarButton;

			if ( this.button != null )
			{
				try
				{
					this.button.Click += new _CommandBarButtonEvents_ClickEventHandler(this.OnButtonClick);
				}
				catch{}
			}
		}

		protected override void Disconnect()
		{
			// When isConnectedControl is false, nothing is detached and base.Disconnect is not
			// called.
			if ( this.isConnectedControl )
			{
				if ( this.button != null )
				{
					try
					{
						this.button.Click -= new _CommandBarButtonEvents_ClickEventHandler(this.OnButtonClick);
					}
					catch{}
				}
				base.Disconnect();
			}
		}

		protected override OBDELIXBaseControlCollection GetSubCollection()
		{
			// Buttons have no child controls, so there is no sub-collection.
			return null;
		}

		protected override object GetSupportedTypeControl()
		{
			return MsoControlType.msoControlButton;
		}

		public override void UpdateControlObj(OBDELIXAddinModule addinModule)
		{
			base.UpdateControlObj(addinModule);

			// The base call sets up the Office object; the cached button values are applied only
			// if it ended up connected.
			if ( this.IsConnected )
			{
				this.InitButton(); 
			}
		}

		#endregion

		#region Private methods

		private void PutImage()
		{
			// The cached faceId is checked, not FaceID, so any non-zero face ID suppresses the
			// custom image.
			if ( this.AddinModule != null && this.Image != -1 && this.faceId == 0)
			{
			
				if ( this.ImageList == null )
				{
					if ( this.AddinModule.Images == null )
					{
						return;
					}
					// An index past the end is clamped through the Image setter, which re-enters
					// PutImage while connected. With 5 images and Image 9 it becomes 4; with 0
					// images it becomes -1, and the check below returns.
					if ( this.Image > this.AddinModule.Images.Images.Count - 1)
					{
						this.Image = this.AddinModule.Images.Images.Count - 1;
					}
				}
				else
				{
					if ( this.Image > this.ImageList.Images.Count - 1)
					{
						this.Image = this.ImageList.Images.Count - 1;
					}
				}
					
				if ( this.Image < 0 )
				{
					return;
				}

				object obj = null;
				IntPtr hWnd = System.IntPtr.Zero;
						
				bool conButt2002 = true;
				try
				{
					// Reading Picture late-bound is the test for which drawing path is used; any
					// failure switches to the clipboard path.
					obj = this.button.GetType().InvokeMember("Picture", BindingFlags.GetProperty, null, this.button, null);
				}
				catch
				{
					conButt2002 = false;
				}
				finally
				{
					if ( obj != null ) 
					{
						Globals.ReleaseComObject(obj);
					} 
				}

				int prot = -1;
				try
				{
					try
					{
						// prot stays -1 if reading Protection fails, and the finally block
						// restores protection only when it was read.
						prot = (int)this.button.Parent.Protection;
						this.button.Parent.Protection = OBDELIXMsoBarProtection.obdelixMsoBarNoProtection;
					}
					catch{}

					if ( conButt2002 )
					{
						Bitmap buttBitmap = null;
						IntPtr hBitmap1 = System.IntPtr.Zero;
						IntPtr hDC = System.IntPtr.Zero;
						
						IntPtr imageHDC = System.IntPtr.Zero;
						IntPtr maskHDC = System.IntPtr.Zero;

						IntPtr hBitmap2 = System.IntPtr.Zero;

						IntPtr buttIPHandle = System.IntPtr.Zero;
						IntPtr buttMaskHandle = System.IntPtr.Zero;

						IntPtr hMask_DC1 = System.IntPtr.Zero;
						IntPtr hMask_DC2 = System.IntPtr.Zero;

						IntPtr buttMaskelSelect = System.IntPtr.Zero;
						IntPtr buttMaskelSelect2 = System.IntPtr.Zero;

						// Creating a 16 x 16 clean version - part 2 (converting to true mask)
				
						if ( this.ImageList == null )
						{
							// Two separate handles come from the same image. hBitmap1 is the
							// drawing source in hMask_DC1, and hBitmap2 goes to the Picture
							// object.
							hBitmap1 = ((this.AddinModule.Images.Images[this.Image]) as Bitmap).GetHbitmap();
							hBitmap2 = ((this.AddinModule.Images.Images[this.Image]) as Bitmap).GetHbitmap();
						}
						else
						{
							hBitmap1 = ((this.ImageList.Images[this.Image]) as Bitmap).GetHbitmap();
							hBitmap2 = ((this.ImageList.Images[this.Image]) as Bitmap).GetHbitmap();
						}
	
						// hWnd is zero here, so GetDC returns a device context for the whole
						// screen.
						hDC = Win32.GetDC(hWnd);
						imageHDC = Win32.CreateCompatibleDC(hDC);
						maskHDC = Win32.CreateCompatibleDC(hDC);
	
						// Every blit copies a 16x16 area from 0,0 into these 16x16 bitmaps, so
						// larger images are cut to their top-left 16x16 pixels.
						buttIPHandle = Win32.CreateCompatibleBitmap(hDC, 16, 16);
						buttMaskHandle = Win32.CreateCompatibleBitmap(hDC, 16, 16);
	
						buttMaskelSelect = Win32.SelectObject(imageHDC, buttIPHandle);
						buttMaskelSelect2 = Win32.SelectObject(maskHDC, buttMaskHandle);
	
						hMask_DC1 = Win32.CreateCompatibleDC(hDC);
						hMask_DC2 = Win32.SelectObject(hMask_DC1, hBitmap1);
	
						int cr321 = Win32.SetBkColor(hMask_DC1, ColorTranslator.ToWin32(this.ImageTransparentColor));
						// The image is drawn with its transparent color skipped, and the mask is
						// made from that drawing.
						Win32.TransparentBlt(imageHDC, 0, 0, 16, 16, hMask_DC1, 0, 0, 16, 16, (uint)ColorTranslator.ToWin32(this.ImageTransparentColor));
						Win32.BitBlt(maskHDC, 0, 0, 16, 16, imageHDC, 0, 0, 0x00330008); // NOTSRCCOPY

						// Puts back the background color saved by the earlier SetBkColor.
						Win32.SetBkColor(hMask_DC1, cr321);

						Win32.RECT rect1 = new Win32.RECT();
						Win32.SetRect(ref rect1, 0, 0, 16, 16);

						Win32.FillRect(imageHDC, ref rect1, Win32.CreateSolidBrush(0x00FFFFFF)); // fill the rect

						Win32.TransparentBlt(imageHDC, 0, 0, 16, 16, hMask_DC1, 0, 0, 16, 16, (uint)ColorTranslator.ToWin32(this.ImageTransparentColor));
						// imageHDC is filled, the image is drawn again without its transparent
						// color, and the result is ANDed with the mask.
						Win32.BitBlt(imageHDC, 0, 0, 16, 16, maskHDC, 0, 0, 0x008800C6); // SRCAND

						IPictureDisp oPictureDisp1 = null;
						Win32.PICTDESC oPictDesc = new Win32.PICTDESC();

						// The description points to hBitmap2; the second and third handles are
						// zero.
						oPictDesc.cbSizeOfStruct = 20;
						oPictDesc.picType = 1;
						oPictDesc.handle1 = hBitmap2.ToInt32();
						IntPtr hTmp123 = System.IntPtr.Zero;
						oPictDesc.handle2 = hTmp123.ToInt32(); 
						hTmp123 = System.IntPtr.Zero;
						oPictDesc.handle3 = hTmp123.ToInt32();

						Guid oGuid = typeof( IPictureDisp ).GUID;
						// fOwn is false, so the picture object does not take ownership of
						// hBitmap2, and it is deleted explicitly after the assignment.
						Win32.OleCreatePictureIndirect( ref oPictDesc, ref oGuid, false, ref oPictureDisp1 );

						if ( oPictureDisp1 != null )
						{
							try
							{
								this.button.Picture = oPictureDisp1;
							}
							catch(Exception e) 
							{}					
							Win32.DeleteObject(hBitmap2);
						}

						// The Mask picture uses the composed contents of buttIPHandle, copied
						// through a managed Bitmap into a new HBITMAP that reuses the same
						// PICTDESC.
						buttBitmap = System.Drawing.Image.FromHbitmap(buttIPHandle);
						hBitmap2 = buttBitmap.GetHbitmap();

						oPictDesc.handle1 = hBitmap2.ToInt32();

						oPictureDisp1 = null;
						// create a PictureDisp object
						Win32.OleCreatePictureIndirect( ref oPictDesc, ref oGuid, false, ref oPictureDisp1 );
						if ( oPictureDisp1 != null )
						{
							try
							{
								this.button.Mask = oPictureDisp1;
							}
							catch{}
							Win32.DeleteObject(hBitmap2);
						}

						hWnd = System.IntPtr.Zero;

						// Each device context gets back the bitmap it had before, and then the
						// DCs, bitmaps and the screen DC are freed.
						Win32.SelectObject(hMask_DC1, hMask_DC2);
						Win32.SelectObject(imageHDC, buttMaskelSelect);
						Win32.SelectObject(imageHDC, buttMaskelSelect2);

						Win32.DeleteDC(hMask_DC1);
						Win32.DeleteDC(imageHDC);
						Win32.DeleteDC(maskHDC);
						
						Win32.DeleteObject(buttIPHandle);
						Win32.DeleteObject(buttMaskHandle);
						Win32.DeleteObject(hBitmap1);
			
						Win32.ReleaseDC(System.IntPtr.Zero, hDC);

						((System.Drawing.Image)buttBitmap).Dispose();
					}
					else
					{
						// < Office 2002
						// using the clipboard
				
						object oldContent = string.Empty;

						try
						{
							// Only text content is saved. Any other clipboard format present
							// before is replaced by the text saved here, or by an empty string.
							if (Clipboard.GetDataObject().GetDataPresent("System.String",true))
							{
								oldContent = Clipboard.GetDataObject().GetData("System.String",true);
							}
						}
						catch
						{
						}

						try
						{
							IntPtr hBitmap1 = System.IntPtr.Zero;
							IntPtr hWnd1 = System.IntPtr.Zero;
						
							IntPtr imageHDC = System.IntPtr.Zero;


							IntPtr backgroundHDC = System.IntPtr.Zero;
							IntPtr backgroundHBitmap = System.IntPtr.Zero;
							IntPtr backgroundOldHBitmap = System.IntPtr.Zero;

							// get the standart Image HBITMAP handle
							if ( this.ImageList == null )
							{
								hBitmap1 = ((this.AddinModule.Images.Images[this.Image]) as Bitmap).GetHbitmap();
							}
							else
							{
								hBitmap1 = ((this.ImageList.Images[this.Image]) as Bitmap).GetHbitmap();
							}

							hWnd1 = Win32.GetDC(hWnd);
							imageHDC = Win32.CreateCompatibleDC(hWnd1);
							IntPtr imageOldhBitmap = Win32.SelectObject(imageHDC, hBitmap1);

							backgroundHDC = Win32.CreateCompatibleDC(hWnd1);
							backgroundHBitmap = Win32.CreateCompatibleBitmap(hWnd1, 16, 16);
							backgroundOldHBitmap = Win32.SelectObject(backgroundHDC,backgroundHBitmap);

							Win32.RECT rect1 = new Win32.RECT();
							Win32.SetRect(ref rect1, 0, 0, 16, 16);

							// The background is filled first, so pixels in the transparent color
							// show the system face color after the TransparentBlt.
							Win32.FillRect(backgroundHDC, ref rect1, Win32.GetSysColorBrush(15)); // fill the rect - Win32.COLOR_3DFACE  
							Win32.TransparentBlt(backgroundHDC, 0, 0, 16, 16, imageHDC, 0, 0, 16, 16, (uint)ColorTranslator.ToWin32(this.ImageTransparentColor));

							// The clipboard is emptied and loaded with the bitmap so that
							// PasteFace can read it.
							Win32.OpenClipboard(0);
							Win32.EmptyClipboard();
							Win32.SetClipboardData(2, backgroundHBitmap); // CF_BITMAP
							Win32.CloseClipboard();

							hWnd = System.IntPtr.Zero;

							Win32.SelectObject(backgroundHDC, backgroundOldHBitmap);
							Win32.SelectObject(imageHDC, imageOldhBitmap);

							Win32.DeleteDC(backgroundHDC);
							Win32.DeleteDC(imageHDC);

							Win32.ReleaseDC(System.IntPtr.Zero, hWnd1);

							Win32.DeleteObject(backgroundHBitmap);
							Win32.DeleteObject(hBitmap1);

							try
							{
								this.button.PasteFace();
							}
							catch{}
						}
						finally
						{
							try
							{
								// Runs even when PasteFace or the GDI calls fail, so the saved
								// text is always put back.
								Clipboard.SetDataObject(oldContent, true);
							}
							catch{}
						}
					}			
				}
				catch(Exception Exc)
				{
					// Without the Windows GDI (user32/gdi32) the button keeps its caption and no face.
					if ( !(Exc is EntryPointNotFoundException || Exc is DllNotFoundException) )
						this.AddinModule.DoError(this, Exc);
				}
				finally
				{
					// Restores the protection value read at the start, casting the saved int back
					// to the enum.
					if ( prot != -1 )
					{
						try
						{
							this.button.Parent.Protection = (OBDELIXMsoBarProtection)prot;
						}
						catch{}
					}
				}					
			}
		}

		private void InitButton()
		{
			// faceId and shortcutText are pushed only when they are not the defaults; State, Style
			// and HyperlinkType are always pushed. PutImage runs last and uses the cached faceId.
			if ( this.faceId != 0 )
			{
				this.FaceID = this.faceId;
			}

			if ( this.shortcutText != string.Empty )
			{
				this.ShortcutText = this.shortcutText; 
			}

			this.State = this.state; 

			this.Style = this.style; 
						
			this.HyperlinkType = this.hyperlinkType; 
		
			this.PutImage();
		}

		#endregion

		#region Override method

		protected override bool UpdateProperties(string regKey, bool forceUpdate)
		{
			bool bResult = false;

			// The button is reinitialized only when the base update reports a change and the
			// control is connected; the base result is returned unchanged.
			bResult = base.UpdateProperties(regKey, forceUpdate);

			if ( this.IsConnected )
			{
				if ( bResult ) 
				{
					this.InitButton();
				}
			}
			
			return bResult;
		}

		#endregion

	}
	#endregion	
}
