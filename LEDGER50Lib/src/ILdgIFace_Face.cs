#pragma warning disable 1591

namespace LEDGER50Lib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// ILdgIFace_Face
    /// </summary>
    [ComImport()]
    [Guid("F791C04C-ED95-11D2-9362-00403332E72F")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface ILdgIFace_Face
    {
        
        /// <summary>
        /// bvarIncludePart is marshalled as a VARIANT, so any boxed value can be passed, and the
        /// int result comes straight back from the dispatch call.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(18)]
        int get_BottomRow([MarshalAs(UnmanagedType.Struct)] object bvarIncludePart);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(15)]
        void ForceRefresh();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(16)]
        void ResetColIndex();
        
        /// <summary>
        /// get_Switch and set_Switch share DispId 19, so they address one indexed member keyed by
        /// an E_LDG_LdgFlag value, and set_Switch passes the new state in p1.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(19)]
        bool get_Switch(E_LDG_LdgFlag lIndex);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(19)]
        void set_Switch(E_LDG_LdgFlag lIndex, bool p1);

        int Rows { get; set; }
    }

#pragma warning restore 1591
}
