/*
 * Binds a creatable COM class to ILdgIFace_Printer, and each extern member keeps the interface's
 * DispId, so a call through either type reaches the same dispatch member. The print and setup
 * calls return the component's int results. Footers, switches and margins are indexed members,
 * read with a get_ method and written with a set_ method under one shared DispId.
 */
#pragma warning disable 1591

namespace LEDGER50Lib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// LdgIFacePrinterClass
    /// </summary>
    [ComImport()]
    [Guid("88F18FE9-EE5C-11D2-9362-00403332E72F")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class LdgIFacePrinterClass : ILdgIFace_Printer, LdgIFacePrinter
    {
        
        /// <summary>
        /// The footer comes back as a COM interface pointer wrapped for .NET and is indexed by a
        /// plain int.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(13)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern LdgHeadFooter get_Footer(int lIndex);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(13)]
        public virtual extern void set_Footer(int lIndex, [MarshalAs(UnmanagedType.Interface)] LdgHeadFooter p1);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        public virtual extern int Preview();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(6)]
        public virtual extern int PrintSelect();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(7)]
        public virtual extern int PrintDirect();
        
        /// <summary>
        /// IsPreview takes no arguments and returns a bool, while the other calls in this group
        /// return ints.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(8)]
        public virtual extern bool IsPreview();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(9)]
        public virtual extern int PrtPropsDlg();
        
        /// <summary>
        /// Switch keys are E_LDG_PrtFlag values, and p1 is the state that set_Switch writes under
        /// the same DispId 14.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(14)]
        public virtual extern bool get_Switch(E_LDG_PrtFlag lIndex);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(14)]
        public virtual extern void set_Switch(E_LDG_PrtFlag lIndex, bool p1);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(10)]
        public virtual extern int SetupPrinter();
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(11)]
        public virtual extern int SetupPage();
        
        /// <summary>
        /// Margin values are single-precision floats keyed by E_LDG_Margin; a value written with
        /// set_Margin goes through DispId 15, the same id that get_Margin reads.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(15)]
        public virtual extern float get_Margin(E_LDG_Margin lIndex);
        
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(15)]
        public virtual extern void set_Margin(E_LDG_Margin lIndex, float p1);
    }

#pragma warning restore 1591
}
