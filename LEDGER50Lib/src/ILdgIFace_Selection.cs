/*
 * Declares a dispatch COM interface with two selection calls: Copy on the current selection and
 * SelectCell by row and column.
 */
#pragma warning disable 1591

namespace LEDGER50Lib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// ILdgIFace_Selection
    /// </summary>
    [ComImport()]
    [Guid("774C7544-02D7-11D3-9362-00403332E72F")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface ILdgIFace_Selection
    {
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(7)]
        void Copy();
        
        /// <summary>
        /// Row and Col are passed as plain ints, and because the method returns void, nothing comes
        /// back for the caller to check.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(8)]
        void SelectCell(int Row, int Col);
    }

#pragma warning restore 1591
}
