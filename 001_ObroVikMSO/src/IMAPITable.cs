/*
 * Declares the MAPI table interface as an IUnknown vtable, for setting columns, restricting,
 * sorting, positioning and reading rows. Calls are dispatched by position, so the slot order must
 * match the native interface exactly. Each method returns its HRESULT as an int under PreserveSig.
 * Row sets, restrictions and sort orders cross as raw IntPtr structures, and flags are typed as
 * int here rather than uint.
 */
using System;
using System.Runtime.InteropServices;

namespace ObroVik.MSO {
  [ComImport,Guid("00020301-0000-0000-C000-000000000046"),
   InterfaceType(ComInterfaceType.InterfaceIsIUnknown),ComVisible(false)]
	internal interface IMAPITable
  {
    [PreserveSig]int GetLastError(
      [In] int hResult,
      [In] int ulFlags,
      [Out] out IntPtr lppMAPIError);
    /// <summary>
    /// The sink is passed as a raw IntPtr, so the caller supplies the IMAPIAdviseSink interface
    /// pointer itself. The connection number returned in lpulConnection is the value Unadvise
    /// expects.
    /// </summary>
    [PreserveSig]int Advise(
      [In] int ulEventMask, 
      [In] IntPtr lpAdviseSink, 
      [Out] out int lpulConnection);
    [PreserveSig]int Unadvise(
      [In] int ulConnection);
    [PreserveSig]int GetStatus(
      [Out] out int lpulTableStatus, 
      [Out] out int lpulTableType);
    /// <summary>
    /// The column set chosen here decides which properties QueryRows returns, so set it before
    /// reading rows.
    /// </summary>
    [PreserveSig]int SetColumns(
      [In]IntPtr lpPropTagArray,
      [In] int ulFlags);
    [PreserveSig]int QueryColumns(
      [In] int ulFlags,
      [Out] out IntPtr lpPropTagArray);
    [PreserveSig]int GetRowCount(
      [In] int ulFlags,
      [Out] out int lpulCount);
    /// <summary>
    /// bkOrigin names a bookmark, either one of the fixed origins or one from CreateBookmark.
    /// lplRowsSought reports how far the cursor actually moved, which can be fewer than lRowCount
    /// at the edge of the table.
    /// </summary>
    [PreserveSig]int SeekRow(
      [In] int bkOrigin,
      [In] int lRowCount,
      [Out] out int lplRowsSought);
    [PreserveSig]int SeekRowApprox(
      [In] int ulNumerator,
      [In] int ulDenominator);
    [PreserveSig]int QueryPosition(
      [Out] out int lpulRow,
      [Out] out int lpulNumerator,
      [Out] out int lpulDenominator);
    [PreserveSig]int FindRow(
      [In] IntPtr lpRestriction,
      [In] int bkOrigin,
      [In] int ulFlags);
    [PreserveSig]int Restrict(
      [In] IntPtr lpRestriction,
      [In] int ulFlags);
    [PreserveSig]int CreateBookmark(
      [Out] out IntPtr lpbkPosition);
    [PreserveSig]int FreeBookmark(
      [In] int bkPosition);
    [PreserveSig]int SortTable(
      [In] IntPtr lpSortCriteria,
      [In] int ulFlags);
    [PreserveSig]int QuerySortOrder(
      [Out] out IntPtr lppSortCriteria);
    /// <summary>
    /// Reads up to lRowCount rows from the current position and advances the cursor. lppRows is a
    /// MAPI-allocated SRowSet that MAPI convention releases with FreeProws.
    /// </summary>
    [PreserveSig]int QueryRows(
      [In] int lRowCount,
      [In] int ulFlags,
      [Out] out IntPtr lppRows);
    [PreserveSig]int Abort();
    [PreserveSig]int ExpandRow(
      [In] int cbInstanceKey,
      [In][MarshalAs(UnmanagedType.U1)]ref byte pbInstanceKey,
      [In] int ulRowCount,
      [In] int ulFlags,
      [Out] out IntPtr lppRows, 
      [Out] out int lpulMoreRows);
    [PreserveSig]int CollapseRow(
      [In] int cbInstanceKey,
      [In][MarshalAs(UnmanagedType.U1)]ref byte  pbInstanceKey,
      [In] int ulFlags,
      [Out] out int lpulRowCount);
    [PreserveSig]int WaitForCompletion(
      [In] int ulFlags,
      [In] int ulTimeout,
      [Out] out int lpulTableStatus);
    [PreserveSig]int GetCollapseState(
      [In] int ulFlags,
      [In] int cbInstanceKey,
      [In]ref byte lpbInstanceKey,
      [Out] out int lpcbCollapseState,
      [Out] out IntPtr lppbCollapseState);
    [PreserveSig]int SetCollapseState(
      [In] int ulFlags, 
      [In] int cbCollapseState, 
      [In] ref byte pbCollapseState, 
      [Out] out IntPtr lpbkLocation);
	}
}
