/*
 * Binds a creatable COM class to ILdgIFace_Selection; its extern Copy and SelectCell keep DispIds
 * 7 and 8, so calls through the class or the interface reach the same members.
 */
#pragma warning disable 1591

namespace LEDGER50Lib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// LdgIFaceSelectionClass
    /// </summary>
    [ComImport()]
    [Guid("774C7546-02D7-11D3-9362-00403332E72F")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class LdgIFaceSelectionClass : ILdgIFace_Selection, LdgIFaceSelection
    {
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(7)]
        public virtual extern void Copy();
        
        /// <summary>
        /// The Row and Col parameter names match the interface, and both values are passed straight
        /// to the dispatch call.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(8)]
        public virtual extern void SelectCell(int Row, int Col);
    }

#pragma warning restore 1591
}
