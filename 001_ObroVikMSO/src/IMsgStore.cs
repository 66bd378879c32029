/*
 * Declares the MAPI message store interface as a flat IUnknown vtable. A ComImport interface does
 * not inherit the slots of its base, so the eleven IMAPIProp methods are declared again first, in
 * IMAPIProp's order. The store's own methods follow, starting at Advise. Adding, removing or
 * reordering any member shifts every later slot and calls the wrong native method. All methods use
 * PreserveSig and return the HRESULT as an int. Entry IDs travel as a byte count plus a pointer.
 */
using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO {
  [ComImport,Guid("00020306-0000-0000-C000-000000000046"),
   InterfaceType(ComInterfaceType.InterfaceIsIUnknown),ComVisible(false)]
	internal interface IMsgStore {
    [PreserveSig]int GetLastError(
      [In] int hResult,
      [In] uint ulFlags,
      [Out] out IntPtr lppMAPIError);
    [PreserveSig]int SaveChanges(
      [In] [MarshalAs(UnmanagedType.U4)] uint ulFlags);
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
    /// <summary>
    /// Unlike the table's Advise, this one marshals the sink as the managed IMAPIAdviseSink
    /// interface. Per MAPI, a zero cbEntryID with a null lpEntryID subscribes to events for the
    /// whole store.
    /// </summary>
    [PreserveSig]int Advise(
      [In] int cbEntryID, 
      [In] IntPtr lpEntryID,
      [In] int ulEventMask, 
      [In] IMAPIAdviseSink lpAdviseSink, 
      [Out] out int lpulConnection);
    /// <summary>
    /// Takes the connection number returned by Advise. The sink stays registered until this is
    /// called.
    /// </summary>
    [PreserveSig]int Unadvise(
      [In] int ulConnection);
    /// <summary>
    /// lpulResult is nonzero when both IDs name the same object. Two different byte strings can
    /// refer to one object, so use this call rather than a byte-by-byte comparison.
    /// </summary>
    [PreserveSig]int CompareEntryIDs(
      [In] int cbEntryID1, 
      [In] IntPtr lpEntryID1, 
      [In] int cbEntryID2, 
      [In] IntPtr lpEntryID2,
      [In] int ulFlags, 
      [Out] out int lpulResult);
    /// <summary>
    /// lpulObjType reports the kind of object opened. lppUnk is a raw interface pointer that the
    /// caller must query for the interface it needs and then release.
    /// </summary>
    [PreserveSig]int OpenEntry(
      [In] int cbEntryID, 
      [In] IntPtr lpEntryID, 
      [In] ref Guid lpInterface,
      [In] int ulFlags, 
      [Out] out int lpulObjType,
      [Out] out IntPtr lppUnk);
    [PreserveSig]int SetReceiveFolder(
      [In] [MarshalAs(UnmanagedType.LPWStr)] string lpszMessageClass, 
      [In] int ulFlags,
      [In] int cbEntryID,
      [In] IntPtr lpEntryID);
    [PreserveSig]int GetReceiveFolder(
      [In] [MarshalAs(UnmanagedType.LPWStr)] string lpszMessageClass, 
      [In] int ulFlags,
      [Out] out int lpcbEntryID, 
      [Out] out IntPtr lppEntryID,
      [In, Out, MarshalAs(UnmanagedType.LPWStr)] ref string lppszExplicitClass);
    [PreserveSig]int GetReceiveFolderTable(
      [In] int ulFlags,
      [Out] out IntPtr lppTable);
    [PreserveSig]int StoreLogoff(
      [Out] out int lpulFlags);
    [PreserveSig]int AbortSubmit(
      [In] int cbEntryID, 
      [In] IntPtr lpEntryID,
      [In] int ulFlags);
    [PreserveSig]int GetOutgoingQueue(
      [In] int ulFlags,
      [Out] out IntPtr lppTable);
    [PreserveSig]int SetLockState(
      [In] IntPtr lpMessage, 
      [In] int ulLockState);
    [PreserveSig]int FinishedMsg(
      [In] int ulFlags,
      [In] int cbEntryID, 
      [In] IntPtr lpEntryID);
    [PreserveSig]int NotifyNewMail(
      [In] IntPtr lpNotification);
	}
}
