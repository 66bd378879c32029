/*
 * Declares the MAPI property interface as a raw IUnknown-based vtable, so managed code can read,
 * write, copy and name the properties of MAPI objects through native pointers. The runtime calls
 * these methods by slot position, not by name, so their order must match the native interface.
 * Every method uses PreserveSig, which means a failure comes back as the returned HRESULT instead
 * of an exception, and callers must test it. Property structures cross as IntPtr.
 */
using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO {
  [ComImport,Guid("00020303-0000-0000-C000-000000000046"),
   InterfaceType(ComInterfaceType.InterfaceIsIUnknown),ComVisible(false)]
	internal interface IMAPIProp
	{
    /// <summary>
    /// GetLastError comes first because it fills the first slot after the implied IUnknown methods,
    /// so reordering any member here would call the wrong native method.
    /// </summary>
    [PreserveSig]int GetLastError(
      [In] int hResult,
      [In] uint ulFlags,
      [Out] out IntPtr lppMAPIError);
    [PreserveSig]int SaveChanges(
      [In] [MarshalAs(UnmanagedType.U4)] uint ulFlags);
    /// <summary>
    /// lpPropTagArray points to a native SPropTagArray, and lppPropArray receives a MAPI-allocated
    /// array of lpcValues SPropValue entries, which MAPI convention releases with MAPIFreeBuffer.
    /// </summary>
    [PreserveSig]int GetProps(
      [In] IntPtr lpPropTagArray,
      [In] [MarshalAs(UnmanagedType.U4)] uint ulFlags,
      [Out] [MarshalAs(UnmanagedType.U4)] out uint lpcValues,
      [Out] out IntPtr lppPropArray);
    [PreserveSig]int GetPropList(
      [In] [MarshalAs(UnmanagedType.U4)] uint ulFlags,
      [Out] out IntPtr lppPropTagArray);
    [PreserveSig]int OpenProperty(
      [In] [MarshalAs(UnmanagedType.U4)] uint ulPropTag,
      [In] ref Guid lpiid,
      [In] [MarshalAs(UnmanagedType.U4)] uint ulInterfaceOptions,
      [In] [MarshalAs(UnmanagedType.U4)] uint ulFlags,
      [Out] out IntPtr lppUnk);
    [PreserveSig]int SetProps(
      [In] [MarshalAs(UnmanagedType.U4)] uint cValues,
      [In] IntPtr lpPropArray,
      [Out] out IntPtr lppProblems);
    [PreserveSig]int DeleteProps(
      [In] IntPtr lpPropTagArray,
      [Out] out IntPtr lppProblems);
    [PreserveSig]int CopyTo(
      [In] [MarshalAs(UnmanagedType.U4)] uint ciidExclude,
      [In] ref Guid rgiidExclude,
      [In] IntPtr lpExcludeProps,
      [In] [MarshalAs(UnmanagedType.U4)] uint ulUIParam,
      [In] IntPtr lpProgress,
      [In] ref Guid lpInterface,
      [In] IntPtr lpDestObj,
      [In] [MarshalAs(UnmanagedType.U4)] uint ulFlags,
      [Out] out IntPtr lppProblems);
    [PreserveSig]int CopyProps(
      [In] IntPtr lpIncludeProps,
      [In] [MarshalAs(UnmanagedType.U4)] uint ulUIParam,
      [In] IntPtr lpProgress,
      [In] ref Guid lpInterface,
      [In] IntPtr lpDestObj,
      [In] [MarshalAs(UnmanagedType.U4)] uint ulFlags,
      [Out] out IntPtr lppProblems);
    [PreserveSig]int GetNamesFromIDs(
      [Out] out IntPtr lppPropTags,
      [In] ref Guid lpPropSetGuid,
      [In] [MarshalAs(UnmanagedType.U4)] uint ulFlags,
      [Out] [MarshalAs(UnmanagedType.U4)] out uint lpcPropNames,
      [Out] out IntPtr lpppPropNames);
    [PreserveSig]int GetIDsFromNames(
      [In] [MarshalAs(UnmanagedType.U4)] uint cPropNames,
      [In] ref IntPtr lppPropNames,
      [In] [MarshalAs(UnmanagedType.U4)] uint ulFlags,
      [Out] out IntPtr lppPropTags);
  }
}
