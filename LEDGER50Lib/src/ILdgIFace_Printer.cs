/*
 * Declares a dispatch COM interface for printing and previewing: printer, page and print-property
 * dialogs, direct and selective printing, plus indexed footers, switches and margins. Each
 * getter/setter pair shares one DispId, so the pair addresses a single indexed dispatch member,
 * and the getter reads it while the setter writes p1.
 */
#pragma warning disable 1591

namespace LEDGER50Lib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// ILdgIFace_Printer
    /// </summary>
    [ComImport()]
    [Guid("88F18FE7-EE5C-11D2-9362-00403332E72F")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface ILdgIFace_Printer
    {
        
        /// <summary>
        /// Footers are exchanged as LdgHeadFooter COM interface pointers and selected by an int
        /// index; set_Footer passes the replacement in p1.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(13)]
        [return: MarshalAs(UnmanagedType.Interface)]
        LdgHeadFooter get_Footer(int lIndex);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(13)]
        void set_Footer(int lIndex, [MarshalAs(UnmanagedType.Interface)] LdgHeadFooter p1);
        
        /// <summary>
        /// Preview, PrintSelect, PrintDirect, PrtPropsDlg, SetupPrinter and SetupPage take no
        /// arguments and each returns the component's int result unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        int Preview();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(6)]
        int PrintSelect();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(7)]
        int PrintDirect();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(8)]
        bool IsPreview();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(9)]
        int PrtPropsDlg();
        
        /// <summary>
        /// Switches here are keyed by E_LDG_PrtFlag, a different enum from the one ILdgIFace_Face
        /// uses, so the two switch sets take separate kinds of key.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(14)]
        bool get_Switch(E_LDG_PrtFlag lIndex);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(14)]
        void set_Switch(E_LDG_PrtFlag lIndex, bool p1);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(10)]
        int SetupPrinter();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(11)]
        int SetupPage();
        
        /// <summary>
        /// Margins are floats keyed by E_LDG_Margin, and the getter and setter share DispId 15.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(15)]
        float get_Margin(E_LDG_Margin lIndex);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(15)]
        void set_Margin(E_LDG_Margin lIndex, float p1);
    }

#pragma warning restore 1591
}
