/*
 * Binds a creatable COM class to ILdgIFace_File with extern Load and Save whose DispIds, 2 and 3,
 * repeat the interface's, so both call paths reach the same dispatch members.
 */
#pragma warning disable 1591

namespace LEDGER50Lib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// LdgIFaceFileClass
    /// </summary>
    [ComImport()]
    [Guid("88F18FE6-EE5C-11D2-9362-00403332E72F")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class LdgIFaceFileClass : ILdgIFace_File, LdgIFaceFile
    {
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        public virtual extern bool Load([MarshalAs(UnmanagedType.BStr)] string strPathName);
        
        /// <summary>
        /// The path goes across as a BSTR, and the bool result is returned exactly as the component
        /// gives it.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern bool Save([MarshalAs(UnmanagedType.BStr)] string strPathName);
    }

#pragma warning restore 1591
}
