/*
 * Declares a dispatch COM interface that loads and saves the component's content by file path,
 * with each call dispatched by its DispId.
 */
#pragma warning disable 1591

namespace LEDGER50Lib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// ILdgIFace_File
    /// </summary>
    [ComImport()]
    [Guid("88F18FE4-EE5C-11D2-9362-00403332E72F")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface ILdgIFace_File
    {
        
        /// <summary>
        /// The path is marshalled as a BSTR, and the bool result is the component's own success
        /// flag; Save, with DispId 3, takes its path the same way.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        bool Load([MarshalAs(UnmanagedType.BStr)] string strPathName);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        bool Save([MarshalAs(UnmanagedType.BStr)] string strPathName);
    }

#pragma warning restore 1591
}
