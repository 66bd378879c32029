using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
	/// <summary>
	/// The MAPI functions the library calls directly.
	/// </summary>
	internal sealed class MAPIInvoke
	{
		private MAPIInvoke() {}

		/// <summary>Frees memory that MAPI allocated.</summary>
		[DllImport("mapi32.dll", EntryPoint = "MAPIFreeBuffer@4")]
		internal static extern int MAPIFreeBuffer(IntPtr buffer);

		/// <summary>Allocates memory that MAPIFreeBuffer frees.</summary>
		[DllImport("mapi32.dll", EntryPoint = "MAPIAllocateBuffer@8")]
		internal static extern int MAPIAllocateBuffer(uint cbSize, out IntPtr lppBuffer);
	}
}
