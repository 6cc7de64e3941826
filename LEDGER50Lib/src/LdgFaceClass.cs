/*
 * Binds a creatable COM class to ILdgIFace_Face. Every member is extern, so the runtime forwards
 * each call to the COM object, and the DispIds repeat those of the interface, so calls through the
 * class or the interface reach the same dispatch members. ClassInterfaceType.None means no extra
 * class interface is generated.
 */
#pragma warning disable 1591

namespace LEDGER50Lib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// LdgFaceClass
    /// </summary>
    [ComImport()]
    [Guid("F791C04D-ED95-11D2-9362-00403332E72F")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class LdgFaceClass : ILdgIFace_Face, LdgFace
    {
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(18)]
        public virtual extern int get_BottomRow([MarshalAs(UnmanagedType.Struct)] object bvarIncludePart);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(15)]
        public virtual extern void ForceRefresh();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(16)]
        public virtual extern void ResetColIndex();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(19)]
        public virtual extern bool get_Switch(E_LDG_LdgFlag lIndex);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(19)]
        public virtual extern void set_Switch(E_LDG_LdgFlag lIndex, bool p1);

        /// <summary>
        /// Rows is an extern read/write int property with no attributes, and COM interop supplies
        /// both of its accessors.
        /// </summary>
        public virtual extern int Rows { get; set; }
    }

#pragma warning restore 1591
}
