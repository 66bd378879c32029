/*
 * Declares the Windows API calls the library makes: window messages, keyboard hooks, device
 * contexts and GDI drawing, the clipboard, OLE picture creation, the running object table and type
 * library registration. The class is only a static holder. Handles returned by these calls stay
 * the caller's to release with the matching call: ReleaseDC after GetDC, DeleteDC or DeleteObject
 * after the GDI creators, CloseClipboard after OpenClipboard, and UnhookWindowsHookEx after
 * SetWindowsHookEx.
 */
using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	/// <summary>
	/// The Windows API functions, structures and callbacks the library calls.
	/// </summary>
	internal sealed class Win32
	{
		private Win32() {}

		/// <summary>
		/// Unmanaged code does not keep a marshaled delegate alive, so the caller must hold a
		/// reference to it for as long as the hook is installed, or the garbage collector may
		/// collect it.
		/// </summary>
		internal delegate int KeyboardHookProc(int nCode, IntPtr wParam, IntPtr lParam);
		/// <summary>
		/// The same lifetime rule applies here: the delegate must stay referenced until Windows has
		/// called it back.
		/// </summary>
		internal delegate void SendAsyncProc(int hwnd, uint uMsg, uint dwData, int lResult);

		/// <summary>
		/// The fields are in Win32 RECT order; right and bottom are exclusive, so FillRect does not
		/// paint that column and row.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		internal struct RECT
		{
			public int left;
			public int top;
			public int right;
			public int bottom;
		}

		/// <summary>OLE's PICTDESC with the three handle words of its union.</summary>
		[StructLayout(LayoutKind.Sequential)]
		internal struct PICTDESC
		{
			/// <summary>
			/// cbSizeOfStruct must hold the marshaled size, which is 20 bytes with these five int
			/// fields. For a bitmap, handle1 takes the HBITMAP and handle2 the palette.
			/// </summary>
			public int cbSizeOfStruct;
			public int picType;
			public int handle1;
			public int handle2;
			public int handle3;
		}

		/// <summary>PICTYPE values of PICTDESC.picType.</summary>
		internal sealed class PicType
		{
			private PicType() {}
			internal const int PICTYPE_UNINITIALIZED = -1;
			internal const int PICTYPE_NONE = 0;
			internal const int PICTYPE_BITMAP = 1;
			internal const int PICTYPE_METAFILE = 2;
			internal const int PICTYPE_ICON = 3;
			internal const int PICTYPE_ENHMETAFILE = 4;
		}

		/// <summary>
		/// PostMessage queues the message and returns at once. SendMessage below waits until the
		/// window procedure has returned its result.
		/// </summary>
		[DllImport("user32.dll")]
		internal static extern bool PostMessage(IntPtr hWnd, uint msg, IntPtr wParam, IntPtr lParam);
		[DllImport("user32.dll")]
		internal static extern IntPtr SendMessage(IntPtr hWnd, uint msg, IntPtr wParam, IntPtr lParam);
		/// <summary>
		/// Returns at once; Windows later passes the window's result to callback as lResult, along
		/// with dwData.
		/// </summary>
		[DllImport("user32.dll")]
		internal static extern bool SendMessageCallback(IntPtr hWnd, uint msg, IntPtr wParam, IntPtr lParam, SendAsyncProc callback, uint dwData);
		/// <summary>
		/// The returned hook handle is what UnhookWindowsHookEx and CallNextHookEx take; zero means
		/// the hook was not set.
		/// </summary>
		[DllImport("user32.dll")]
		internal static extern int SetWindowsHookEx(int idHook, KeyboardHookProc lpfn, IntPtr hMod, int dwThreadId);
		[DllImport("user32.dll")]
		internal static extern bool UnhookWindowsHookEx(int idHook);
		[DllImport("user32.dll")]
		internal static extern int CallNextHookEx(int idHook, int nCode, IntPtr wParam, IntPtr lParam);
		/// <summary>
		/// A negative result (high bit set) means the key is down; the low bit gives the toggle
		/// state, as for Caps Lock.
		/// </summary>
		[DllImport("user32.dll")]
		internal static extern short GetKeyState(int nVirtKey);
		[DllImport("user32.dll")]
		internal static extern bool IsWindowVisible(IntPtr hWnd);
		/// <summary>
		/// Every caller that registers the same string gets the same message number, so separate
		/// windows can agree on it; zero means failure.
		/// </summary>
		[DllImport("user32.dll", CharSet = CharSet.Unicode)]
		internal static extern int RegisterWindowMessage(string message);

		[DllImport("user32.dll")]
		internal static extern IntPtr GetDC(IntPtr hWnd);
		[DllImport("user32.dll")]
		internal static extern int ReleaseDC(IntPtr hWnd, IntPtr hDC);
		[DllImport("user32.dll")]
		internal static extern int FillRect(IntPtr hDC, ref RECT rect, IntPtr hBrush);
		[DllImport("user32.dll")]
		internal static extern bool SetRect(ref RECT rect, int left, int top, int right, int bottom);
		/// <summary>
		/// The brush belongs to the system and is not passed to DeleteObject.
		/// </summary>
		[DllImport("user32.dll")]
		internal static extern IntPtr GetSysColorBrush(int index);
		/// <summary>
		/// Expected order: OpenClipboard, EmptyClipboard, SetClipboardData, CloseClipboard. Once
		/// SetClipboardData succeeds, the system owns hMem.
		/// </summary>
		[DllImport("user32.dll")]
		internal static extern bool OpenClipboard(int hWndNewOwner);
		[DllImport("user32.dll")]
		internal static extern bool EmptyClipboard();
		[DllImport("user32.dll")]
		internal static extern IntPtr SetClipboardData(uint format, IntPtr hMem);
		[DllImport("user32.dll")]
		internal static extern bool CloseClipboard();

		[DllImport("gdi32.dll")]
		internal static extern IntPtr CreateCompatibleDC(IntPtr hDC);
		[DllImport("gdi32.dll")]
		internal static extern IntPtr CreateCompatibleBitmap(IntPtr hDC, int width, int height);
		/// <summary>
		/// Returns the object previously selected. Selecting it back in before DeleteObject or
		/// DeleteDC frees the new object from the DC.
		/// </summary>
		[DllImport("gdi32.dll")]
		internal static extern IntPtr SelectObject(IntPtr hDC, IntPtr hObject);
		[DllImport("gdi32.dll")]
		internal static extern bool DeleteDC(IntPtr hDC);
		[DllImport("gdi32.dll")]
		internal static extern bool DeleteObject(IntPtr hObject);
		/// <summary>
		/// color is a COLORREF laid out 0x00BBGGRR, so pure red is 0x0000FF.
		/// </summary>
		[DllImport("gdi32.dll")]
		internal static extern int SetBkColor(IntPtr hDC, int color);
		[DllImport("gdi32.dll")]
		internal static extern IntPtr CreateSolidBrush(int color);
		[DllImport("gdi32.dll")]
		internal static extern bool BitBlt(IntPtr hDest, int x, int y, int width, int height, IntPtr hSrc, int xSrc, int ySrc, int rop);
		/// <summary>
		/// Copies with optional stretching and leaves out every source pixel whose colour equals
		/// the transparent COLORREF.
		/// </summary>
		[DllImport("msimg32.dll")]
		internal static extern bool TransparentBlt(IntPtr hDest, int xDest, int yDest, int wDest, int hDest2, IntPtr hSrc, int xSrc, int ySrc, int wSrc, int hSrc2, uint transparent);

		/// <summary>
		/// With PreserveSig false, a failing HRESULT is raised as an exception. If own is true, the
		/// picture destroys the handle when it is released. The two overloads differ only in the
		/// type the picture is returned as.
		/// </summary>
		[DllImport("olepro32.dll", PreserveSig = false)]
		internal static extern void OleCreatePictureIndirect(ref PICTDESC pictdesc, ref Guid iid, bool own, ref IPictureDisp picture);
		[DllImport("olepro32.dll", PreserveSig = false)]
		internal static extern void OleCreatePictureIndirect(ref PICTDESC pictdesc, ref Guid iid, bool own, ref StdPicture picture);

		/// <summary>
		/// These keep PreserveSig, so the caller checks the returned HRESULT, where zero is
		/// success.
		/// </summary>
		[DllImport("ole32.dll")]
		internal static extern int GetRunningObjectTable(int reserved, out UCOMIRunningObjectTable rot);
		[DllImport("ole32.dll")]
		internal static extern int CreateBindCtx(int reserved, out UCOMIBindCtx ctx);

		/// <summary>
		/// Errors are raised as exceptions. fullPath is the .tlb file the registry entries point
		/// at.
		/// </summary>
		[DllImport("oleaut32.dll", CharSet = CharSet.Unicode, PreserveSig = false)]
		internal static extern void RegisterTypeLib(UCOMITypeLib typeLib, string fullPath, string helpDir);
		/// <summary>
		/// Identifies the library by its GUID, major and minor version, locale and platform kind.
		/// </summary>
		[DllImport("oleaut32.dll", PreserveSig = false)]
		internal static extern void UnRegisterTypeLib(ref Guid libID, ushort major, ushort minor, int lcid, SYSKIND syskind);
	}
}
