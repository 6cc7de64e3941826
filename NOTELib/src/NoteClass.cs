/*
 * Wraps a registered COM ActiveX control so managed code can create it and drive it by calling its
 * methods. Because the class is ComImport, constructing it activates the COM class with this Guid.
 * Each extern method has no managed body: the runtime forwards the call to the matching member of
 * _DNote on the live COM object. Events come back through the _DNoteEvents source interface named
 * in ComSourceInterfaces, and _DNoteEvents_Event exposes them as .NET events. The type library
 * flags mark the class as creatable, licensed (creation may go through IClassFactory2) and a
 * control.
 */
namespace NOTELib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ComSourceInterfaces("NOTELib._DNoteEvents\0\0"), Guid("ABE179A6-E382-11D2-942B-0000E87770A3"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FLicensed | TypeLibTypeFlags.FControl)]
    public partial class NoteClass : _DNote, Note, _DNoteEvents_Event
    {
        /// <summary>
        /// Every DispId here must equal the one on the matching _DNote member, because the call
        /// reaches the control only as that dispatch number. The KN_ALIGN value is passed through
        /// as its integer.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(20)]
        public virtual extern void Align(KN_ALIGN nFlags);
        /// <summary>
        /// -552 is the standard ActiveX DISPID_ABOUTBOX, so this id must not be changed to match
        /// the others.
        /// </summary>
        [DispId(-552), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void AboutBox();
        /// <summary>
        /// The string goes across as a BSTR, and the control's VARIANT_BOOL comes back converted to
        /// a managed bool.
        /// </summary>
        [DispId(26), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool AddDataFormat([MarshalAs(UnmanagedType.BStr)] string szDataFormat);
        /// <summary>
        /// szDisplay is optional and is marshalled as a VARIANT. A C# caller may leave it out, in
        /// which case the runtime sends a missing-parameter VARIANT rather than a string.
        /// bEntryType and bValue are plain integers, not bools.
        /// </summary>
        [DispId(32), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool AddKeyWord([MarshalAs(UnmanagedType.BStr)] string szQuery, short bEntryType, int bValue, [Optional, MarshalAs(UnmanagedType.Struct)] object szDisplay);
        [DispId(29), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Clear();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(27)]
        public virtual extern void DefaultSetup(KN_SETUP nSetID);
        [DispId(22), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void EvenlySpace(int bHorizontal);
        [DispId(63), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool Export([MarshalAs(UnmanagedType.BStr)] string szFileName);
        [DispId(34), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void FireQueryDisplay();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(25)]
        public virtual extern void FullHeight();
        /// <summary>
        /// The result arrives as a VARIANT converted to object, so its runtime type depends on what
        /// the control returns and must be checked by the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(42)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object getAllQueryKey();
        /// <summary>
        /// get_MultiProp and set_MultiProp share DispId 36 and are marked SpecialName: they are the
        /// get and put halves of one indexed COM property. C# cannot declare an indexed property
        /// with these arguments, so the halves appear as methods.
        /// </summary>
        [SpecialName, DispId(36), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object get_MultiProp([MarshalAs(UnmanagedType.BStr)] string szPropName, [MarshalAs(UnmanagedType.Struct)] object vaParam);
        /// <summary>
        /// get_ParamSetting pairs with set_ParamSetting on DispId 59. The KN_PAR_TYPE code selects
        /// which setting is read, and the value comes back as an untyped object.
        /// </summary>
        [SpecialName, DispId(59), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object get_ParamSetting(KN_PAR_TYPE iParCode);
        /// <summary>
        /// DispId 37 has only this getter here. Like szDisplay above, nIndex may be omitted.
        /// </summary>
        [SpecialName, DispId(37), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int get_PrintInfo([MarshalAs(UnmanagedType.BStr)] string szInfoName, [Optional, MarshalAs(UnmanagedType.Struct)] object nIndex);
        [DispId(46), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool InsertBKImage([MarshalAs(UnmanagedType.BStr)] string szImageFile);
        [DispId(31), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool InsertImage([MarshalAs(UnmanagedType.BStr)] string szImageFile);
        [DispId(33), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Lock(int bLock);
        /// <summary>
        /// Load results are raw numeric codes from the control, a short here and from
        /// LoadFileByVersion, and an int from LoadXML. They are not bools.
        /// </summary>
        [DispId(28), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern short LoadFile([MarshalAs(UnmanagedType.BStr)] string szFileName);
        [DispId(54), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern short LoadFileByVersion([MarshalAs(UnmanagedType.BStr)] string szFileName, KN_FILE_VERSION lversion);
        /// <summary>
        /// varFile is passed by value as a VARIANT, so the control can read it but cannot hand back
        /// a changed value, unlike SaveXML.
        /// </summary>
        [DispId(43), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int LoadXML([MarshalAs(UnmanagedType.Struct)] object varFile);
        [DispId(64), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int PrintAction(KN_ACTION Action);
        [DispId(48), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void RequestReplaceKey();
        [DispId(21), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SameSize(KN_SAME nFlags);
        [DispId(24), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SaveBinary([MarshalAs(UnmanagedType.BStr)] string szFileName);
        [DispId(23), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SaveText([MarshalAs(UnmanagedType.BStr)] string szFileName);
        /// <summary>
        /// varFile is passed by reference (a VARIANT pointer), so after the call it may hold a
        /// different value written by the control. Pass a variable, not an expression.
        /// </summary>
        [DispId(41), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int SaveXML([MarshalAs(UnmanagedType.Struct)] ref object varFile);
        [DispId(30), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SelectPart([MarshalAs(UnmanagedType.BStr)] string szMask, [MarshalAs(UnmanagedType.Struct)] object vaPart);
        /// <summary>
        /// The first two arguments are the same index pair that get_MultiProp takes. The trailing
        /// p2 is the value being assigned, which is how a COM property put sends its right-hand
        /// side.
        /// </summary>
        [SpecialName, DispId(36), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void set_MultiProp([MarshalAs(UnmanagedType.BStr)] string szPropName, [MarshalAs(UnmanagedType.Struct)] object vaParam, [MarshalAs(UnmanagedType.Struct)] object p2);
        [SpecialName, DispId(59), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void set_ParamSetting(KN_PAR_TYPE iParCode, [MarshalAs(UnmanagedType.Struct)] object p1);
        /// <summary>
        /// DispId 38 is declared only as a put here, so PartProp can be written but not read
        /// through this class.
        /// </summary>
        [SpecialName, DispId(38), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void set_PartProp([MarshalAs(UnmanagedType.BStr)] string szPropName, [MarshalAs(UnmanagedType.Struct)] object p1);
        [DispId(56), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetKeyResult([MarshalAs(UnmanagedType.BStr)] string szKeyOrgin, [MarshalAs(UnmanagedType.BStr)] string szKeyResult);
        [DispId(58), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetPageKeyResult([MarshalAs(UnmanagedType.BStr)] string szKeyOrgin, [MarshalAs(UnmanagedType.BStr)] string szKeyResult);
        [DispId(44), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetSequencePrintOffset(int lPage, int lOffset);
        [DispId(47), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool SetUserDefPaper(int lPaperWidth, int lPaperHeight);
    }
}
