/*
 * Declares a dispatch COM interface that merges rectangular cell ranges and lets callers query or
 * undo merges, with cells addressed by row and column numbers.
 */
#pragma warning disable 1591

namespace LEDGER50Lib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// ILdgIFace_Merge
    /// </summary>
    [ComImport()]
    [Guid("9A8B1BC7-E819-11D2-9362-00403332E72F")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface ILdgIFace_Merge
    {
        
        /// <summary>
        /// The range is given by its top-left and bottom-right corners as four ints, which are
        /// passed unchanged to the dispatch call.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        bool MergeCell(int lRowTop, int lColLeft, int lRowBottom, int lColRight);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        bool UnMerge(int lRow, int lCol);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        void UnMergeAll();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        bool IsCellMerged(int lRow, int lCol);
        
        /// <summary>
        /// The four ref ints carry the merged range's corners back to the caller, and as ref
        /// arguments C# requires them to be assigned before the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        bool GetCellMergeInfo(int lRow, int lCol, ref int rlRowTop, ref int rlColLeft, ref int rlRowBottom, ref int rlColRight);
    }

#pragma warning restore 1591
}
