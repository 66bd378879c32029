/*
 * Declares the MAPI advise-sink callback, whose OnNotify receives cNotif notifications as a native
 * array at lpNotifications.
 */
using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO {
  [ComImport,Guid("00020302-0000-0000-C000-000000000046"),
   InterfaceType(ComInterfaceType.InterfaceIsIUnknown),ComVisible(false)]
	internal interface IMAPIAdviseSink
  {
    [PreserveSig]
    uint OnNotify(int cNotif, IntPtr lpNotifications);
  }
}
