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
	}
}
