/*
 * Binds a creatable COM class to ILdgIFace_Ext through extern members that add words, delete them
 * and read their names.
 */
#pragma warning disable 1591

namespace LEDGER50Lib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// LdgIFaceExtClass
    /// </summary>
    [ComImport()]
    [Guid("FDFF13A6-3922-11D3-9362-00403332E72F")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class LdgIFaceExtClass : ILdgIFace_Ext, LdgIFaceExt
    {
        
        /// <summary>
        /// varPos is optional and marshalled as a VARIANT, so a C# caller may leave it out and the
        /// marshaller then sends a missing value in its place.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        public virtual extern bool AddWord([MarshalAs(UnmanagedType.BStr)] string strName, [Optional()] [MarshalAs(UnmanagedType.Struct)] object varPos);
        
        /// <summary>
        /// DeleteWord takes its index as a VARIANT rather than an int, so the component decides
        /// which kinds of value it accepts.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern bool DeleteWord([MarshalAs(UnmanagedType.Struct)] object varIndex);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_WordName(int lIndex);
    }

#pragma warning restore 1591
}
