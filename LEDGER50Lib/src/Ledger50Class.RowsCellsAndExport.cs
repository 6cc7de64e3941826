/*
 * Declares part of a licensed, creatable ActiveX control class and its hidden dispatch interface
 * _DLedger50, covering row and cell access, export to a series of images or a file, and redraw.
 * Each class member is extern with the same DispId as in _DLedger50, so either way a call reaches
 * the control through IDispatch. Events come from _DLedger50Events, which is named in the
 * null-separated ComSourceInterfaces list and exposed through _DLedger50Events_Event.
 */
#pragma warning disable 1591

namespace LEDGER50Lib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    [ComImport()]
    [ComSourceInterfaces("LEDGER50Lib._DLedger50Events\0\0")]
    [Guid("709F7AE6-E049-11D2-9362-00403332E72F")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FLicensed | TypeLibTypeFlags.FControl)]
    [ClassInterface(ClassInterfaceType.None)]
    public partial class Ledger50Class : _DLedger50, Ledger50, _DLedger50Events_Event
    {
        /// <summary>
        /// get_Row and set_Row share DispId 10, so they address one indexed member keyed by row
        /// number, and rows travel as LdgRow interface pointers.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(10)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern LdgRow get_Row(int lRow);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(10)]
        public virtual extern void set_Row(int lRow, [MarshalAs(UnmanagedType.Interface)] LdgRow p1);

        /// <summary>
        /// Cells are indexed by row, then column, under DispId 11, so get_Cell(3, 2) and
        /// set_Cell(3, 2, c) reach the same indexed member with the same indices.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(11)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Cell get_Cell(int lRow, int lCol);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(11)]
        public virtual extern void set_Cell(int lRow, int lCol, [MarshalAs(UnmanagedType.Interface)] Cell p2);

        /// <summary>
        /// Width, height and both strings are passed unchanged, with path and baseName sent as
        /// BSTRs, and the int result is the component's own value.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(17)]
        public virtual extern int SaveAsPictures(int Width, int height, [MarshalAs(UnmanagedType.BStr)] string path, [MarshalAs(UnmanagedType.BStr)] string baseName);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(22)]
        public virtual extern bool Export([MarshalAs(UnmanagedType.BStr)] string szFileName);

        /// <summary>
        /// DispId -550 is the standard OLE stock Refresh id, so a container that calls the stock
        /// refresh reaches this method.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(-550)]
        public virtual extern void Refresh();
    }
    
    /// <summary>
    /// This is the hidden dispatch interface behind Ledger50Class. Its DispIds must stay identical
    /// to those of the class's extern members, or the two call paths would reach different dispatch
    /// members.
    /// </summary>
    [ComImport()]
    [Guid("709F7AE4-E049-11D2-9362-00403332E72F")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DLedger50
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(10)]
        [return: MarshalAs(UnmanagedType.Interface)]
        LdgRow get_Row(int lRow);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(10)]
        void set_Row(int lRow, [MarshalAs(UnmanagedType.Interface)] LdgRow p1);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(11)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Cell get_Cell(int lRow, int lCol);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(11)]
        void set_Cell(int lRow, int lCol, [MarshalAs(UnmanagedType.Interface)] Cell p2);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(17)]
        int SaveAsPictures(int Width, int height, [MarshalAs(UnmanagedType.BStr)] string path, [MarshalAs(UnmanagedType.BStr)] string baseName);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(22)]
        bool Export([MarshalAs(UnmanagedType.BStr)] string szFileName);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(-550)]
        void Refresh();
    }

#pragma warning restore 1591
}
