/*
 * Declares the IDispatch-only interface through which every NoteClass call reaches the control.
 * The interface is a dispinterface, so the runtime sends each call through IDispatch::Invoke using
 * the member's DispId. Neither the declaration order nor the method names affect which control
 * member runs. Parameter types still matter, because they fix the VARIANT types the control
 * receives. Members repeat NoteClass one for one, and the two lists must stay in step.
 */
namespace NOTELib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// InterfaceIsIDispatch selects late-bound Invoke calls instead of vtable calls. FHidden keeps
    /// the interface out of type-library browsers, and FDispatchable marks it as callable through
    /// IDispatch.
    /// </summary>
    [ComImport, Guid("ABE179A4-E382-11D2-942B-0000E87770A3"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DNote
    {
        /// <summary>
        /// Changing a DispId here without changing it in NoteClass, or the reverse, sends the call
        /// to a different control member or to none.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(20)]
        void Align(KN_ALIGN nFlags);
        /// <summary>
        /// -552 is the standard ActiveX DISPID_ABOUTBOX.
        /// </summary>
        [DispId(-552), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void AboutBox();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(26)]
        bool AddDataFormat([MarshalAs(UnmanagedType.BStr)] string szDataFormat);
        /// <summary>
        /// The optional szDisplay becomes a missing-parameter VARIANT when the caller omits it.
        /// </summary>
        [DispId(32), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool AddKeyWord([MarshalAs(UnmanagedType.BStr)] string szQuery, short bEntryType, int bValue, [Optional, MarshalAs(UnmanagedType.Struct)] object szDisplay);
        [DispId(29), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Clear();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(27)]
        void DefaultSetup(KN_SETUP nSetID);
        [DispId(22), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void EvenlySpace(int bHorizontal);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(63)]
        bool Export([MarshalAs(UnmanagedType.BStr)] string szFileName);
        [DispId(34), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void FireQueryDisplay();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(25)]
        void FullHeight();
        [DispId(42), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object getAllQueryKey();
        /// <summary>
        /// SpecialName plus the shared DispId 36 with set_MultiProp makes this the property-get
        /// half of one indexed property. Both the name and vaParam act as indexes.
        /// </summary>
        [SpecialName, DispId(36), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_MultiProp([MarshalAs(UnmanagedType.BStr)] string szPropName, [MarshalAs(UnmanagedType.Struct)] object vaParam);
        [SpecialName, DispId(59), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_ParamSetting(KN_PAR_TYPE iParCode);
        /// <summary>
        /// nIndex is optional. The result is a plain int with no marshalling attribute, converted
        /// from the VARIANT that Invoke returns.
        /// </summary>
        [SpecialName, DispId(37), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int get_PrintInfo([MarshalAs(UnmanagedType.BStr)] string szInfoName, [Optional, MarshalAs(UnmanagedType.Struct)] object nIndex);
        [DispId(46), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool InsertBKImage([MarshalAs(UnmanagedType.BStr)] string szImageFile);
        [DispId(31), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool InsertImage([MarshalAs(UnmanagedType.BStr)] string szImageFile);
        [DispId(33), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void Lock(int bLock);
        [DispId(28), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        short LoadFile([MarshalAs(UnmanagedType.BStr)] string szFileName);
        [DispId(54), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        short LoadFileByVersion([MarshalAs(UnmanagedType.BStr)] string szFileName, KN_FILE_VERSION lversion);
        /// <summary>
        /// LoadXML receives varFile by value, while SaveXML below takes it by reference so the
        /// control can write into the caller's variable.
        /// </summary>
        [DispId(43), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int LoadXML([MarshalAs(UnmanagedType.Struct)] object varFile);
        [DispId(64), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int PrintAction(KN_ACTION Action);
        [DispId(48), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void RequestReplaceKey();
        [DispId(21), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SameSize(KN_SAME nFlags);
        [DispId(24), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SaveBinary([MarshalAs(UnmanagedType.BStr)] string szFileName);
        [DispId(23), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SaveText([MarshalAs(UnmanagedType.BStr)] string szFileName);
        /// <summary>
        /// Because of ref, the VARIANT may be replaced on return. Callers must pass an assignable
        /// variable.
        /// </summary>
        [DispId(41), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int SaveXML([MarshalAs(UnmanagedType.Struct)] ref object varFile);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(30)]
        void SelectPart([MarshalAs(UnmanagedType.BStr)] string szMask, [MarshalAs(UnmanagedType.Struct)] object vaPart);
        /// <summary>
        /// In this put accessor the last argument, p2, carries the new value, while szPropName and
        /// vaParam select the entry, as in get_MultiProp.
        /// </summary>
        [SpecialName, DispId(36), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void set_MultiProp([MarshalAs(UnmanagedType.BStr)] string szPropName, [MarshalAs(UnmanagedType.Struct)] object vaParam, [MarshalAs(UnmanagedType.Struct)] object p2);
        [SpecialName, DispId(59), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void set_ParamSetting(KN_PAR_TYPE iParCode, [MarshalAs(UnmanagedType.Struct)] object p1);
        /// <summary>
        /// Only a put exists for DispId 38 in this interface.
        /// </summary>
        [SpecialName, DispId(38), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void set_PartProp([MarshalAs(UnmanagedType.BStr)] string szPropName, [MarshalAs(UnmanagedType.Struct)] object p1);
        /// <summary>
        /// SetKeyResult (DispId 56) and SetPageKeyResult (58) take the same two BSTR arguments, so
        /// only the DispId separates them at the control.
        /// </summary>
        [DispId(56), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetKeyResult([MarshalAs(UnmanagedType.BStr)] string szKeyOrgin, [MarshalAs(UnmanagedType.BStr)] string szKeyResult);
        [DispId(58), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetPageKeyResult([MarshalAs(UnmanagedType.BStr)] string szKeyOrgin, [MarshalAs(UnmanagedType.BStr)] string szKeyResult);
        /// <summary>
        /// Both arguments are plain 32-bit integers passed through unchanged.
        /// </summary>
        [DispId(44), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void SetSequencePrintOffset(int lPage, int lOffset);
        [DispId(47), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        bool SetUserDefPaper(int lPaperWidth, int lPaperHeight);
    }
}
