/*
 * Declares the Office custom task pane interface for late-bound COM calls. Each member is bound to
 * a fixed DispId, and Title is the default member.
 */
using System;
using System.Reflection;
using System.Runtime.InteropServices;

namespace ObroVik.MSO
{
    [ComImport()]
    [DefaultMemberAttribute("Title"), Guid("000C033B-0000-0000-C000-000000000046"), ComVisible(false)]
    public interface _CustomTaskPane
    {
        /// <summary>
        /// Title, Application, Window and ContentControl are read-only.
        /// </summary>
        [DispId(0)]
        string Title { [DispId(0)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        [DispId(1)]
        object Application { [DispId(1)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(2)]
        object Window { [DispId(2)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        /// <summary>
        /// Visible, Height, Width and both dock settings are read-write, and each one's getter and
        /// setter share a single DispId.
        /// </summary>
        [DispId(3)]
        bool Visible { [DispId(3)] [param: In] set; [DispId(3)] get; }
        [DispId(4)]
        object ContentControl { [DispId(4)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }
        [DispId(5)]
        int Height { [DispId(5)] [param: In] set; [DispId(5)] get; }
        [DispId(6)]
        int Width { [DispId(6)] [param: In] set; [DispId(6)] get; }
        [DispId(7)]
        ADXCTPDockPosition DockPosition { [DispId(7)] [param: In] set; [DispId(7)] get; }
        [DispId(8)]
        ADXCTPDockPositionRestrict DockPositionRestrict { [DispId(8)] [param: In] set; [DispId(8)] get; }
        [DispId(9)]
        void Delete();
    }
}
