/*
 * Binds a creatable COM class to ILdgIFace_Merge. Its five extern methods keep the interface's
 * DispIds 1 to 5, so calling through the class or through the interface reaches the same merge
 * operations.
 */
#pragma warning disable 1591

namespace LEDGER50Lib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// LdgIFaceMergeClass
    /// </summary>
    [ComImport()]
    [Guid("9A8B1BC9-E819-11D2-9362-00403332E72F")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class LdgIFaceMergeClass : ILdgIFace_Merge, LdgIFaceMerge
    {
        
        /// <summary>
        /// A merge is described by two corners; for example, rows 2 to 4 and columns 1 to 3 are
        /// passed as MergeCell(2, 1, 4, 3).
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        public virtual extern bool MergeCell(int lRowTop, int lColLeft, int lRowBottom, int lColRight);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        public virtual extern bool UnMerge(int lRow, int lCol);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern void UnMergeAll();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern bool IsCellMerged(int lRow, int lCol);
        
        /// <summary>
        /// rlRowTop and the other ref ints are copied back after the call, so C# requires any
        /// locals passed here to be initialized first.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        public virtual extern bool GetCellMergeInfo(int lRow, int lCol, ref int rlRowTop, ref int rlColLeft, ref int rlRowBottom, ref int rlColRight);
    }

#pragma warning restore 1591
}
