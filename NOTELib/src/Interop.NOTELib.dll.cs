/*
 * Declares a dispatch-only COM event interface that a COM object calls by dispatch ID, plus one
 * .NET delegate type per event whose signature repeats the matching interface method's parameters
 * and marshaling. Parameters passed by ref are the channel through which a handler hands values
 * back to the COM caller, for example formatted text, display strings, colors or a replacement
 * key. Values in VARIANT slots arrive as object, and strings as BSTR.
 */
namespace NOTELib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Because the interface is IDispatch-only, the COM side reaches each method through Invoke
    /// using the DispId, not the .NET name or declaration order, so DispIds and parameter lists
    /// must stay as they are.
    /// </summary>
    [ComImport, Guid("ABE179A5-E382-11D2-942B-0000E87770A3"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _DNoteEvents
    {
        /// <summary>
        /// Dispatch IDs -600, -601 and -602 are the standard OLE IDs for Click, DblClick and
        /// KeyDown; KeyCode is by ref so a handler can replace the key code seen by the caller.
        /// </summary>
        [DispId(-602), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void KeyDown(ref short KeyCode, short Shift);
        /// <summary>
        /// szText is the result slot: the handler writes the text produced from dfValue and
        /// szFormat into it.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void FormatValue([MarshalAs(UnmanagedType.BStr)] string szKey, double dfValue, [MarshalAs(UnmanagedType.BStr)] string szFormat, [MarshalAs(UnmanagedType.BStr)] ref string szText);
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void SelectChange(short nTotal, short nUnit, short nRcdLine, short nText, short nRect, short nLine);
        [DispId(-600), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void Click();
        [DispId(-601), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void DblClick();
        /// <summary>
        /// The handler answers by writing both the text and its OLE_COLOR, carried as an unsigned
        /// 32-bit value, into the two ref parameters.
        /// </summary>
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void QueryData([MarshalAs(UnmanagedType.BStr)] string szKey, int nRecordNo, int nEntryNo, [MarshalAs(UnmanagedType.BStr)] ref string szText, [ComAliasName("stdole.OLE_COLOR")] ref uint clrText);
        /// <summary>
        /// var1 and var2 are VARIANT inputs whose meaning is selected by szEventName; varRef is the
        /// VARIANT the handler may write back.
        /// </summary>
        [DispId(4), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void MultiEvents([MarshalAs(UnmanagedType.BStr)] string szEventName, [MarshalAs(UnmanagedType.Struct)] object var1, [MarshalAs(UnmanagedType.Struct)] object var2, [MarshalAs(UnmanagedType.Struct)] ref object varRef);
        [DispId(5), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void MousePos(short x, short y);
        [DispId(6), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void QueryDisplayText([MarshalAs(UnmanagedType.BStr)] string szQuery, [MarshalAs(UnmanagedType.BStr)] ref string szDisplay);
        /// <summary>
        /// Every parameter is by ref, so the handler may change the string, both coordinates and
        /// the VARIANT.
        /// </summary>
        [DispId(7), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void ExtEvent([MarshalAs(UnmanagedType.BStr)] ref string szExt, ref short xpos, ref short ypos, [MarshalAs(UnmanagedType.Struct)] ref object varRef);
        /// <summary>
        /// The handler receives the old key and may return both a new key and the text to display
        /// for it.
        /// </summary>
        [DispId(8), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void OnReplaceKey([MarshalAs(UnmanagedType.BStr)] string szoldKey, [MarshalAs(UnmanagedType.BStr)] ref string szNewKey, [MarshalAs(UnmanagedType.BStr)] ref string szDisplay);
        [DispId(9), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void NotifyBeenUnited([MarshalAs(UnmanagedType.BStr)] string szKey, int nRecordNo, int nEntryNo);
        /// <summary>
        /// The _IE members pass their results as VARIANT (object) instead of the BSTR or uint used
        /// by FormatValue and QueryData, so a handler must store a value the caller can read from a
        /// VARIANT.
        /// </summary>
        [DispId(10), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void FormatValue_IE([MarshalAs(UnmanagedType.BStr)] string strKey, double dfValue, [MarshalAs(UnmanagedType.BStr)] string strFormat, [MarshalAs(UnmanagedType.Struct)] ref object strText);
        [DispId(11), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void QueryData_IE([MarshalAs(UnmanagedType.BStr)] string strQuery, int nRecordNo, int nEntryNo, [MarshalAs(UnmanagedType.Struct)] ref object strText, [MarshalAs(UnmanagedType.Struct)] ref object crText);
        /// <summary>
        /// bBegin and the entry range nEntryStart to nEntryEnd are inputs only; text and color come
        /// back through the two VARIANT ref slots.
        /// </summary>
        [DispId(12), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void QueryExtEntry_IE([MarshalAs(UnmanagedType.BStr)] string strKey, int nRecordNo, bool bBegin, int nEntryStart, int nEntryEnd, [MarshalAs(UnmanagedType.Struct)] ref object strText, [MarshalAs(UnmanagedType.Struct)] ref object crText);
    }

    /// <summary>
    /// ComVisible(false) keeps these delegates out of COM type export; each must keep the same
    /// parameters, ref modifiers and MarshalAs settings as the interface method of the same name,
    /// because a handler receives exactly those arguments.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DNoteEvents_ClickEventHandler();
    [ComVisible(false)]
    public delegate void _DNoteEvents_DblClickEventHandler();
    [ComVisible(false)]
    public delegate void _DNoteEvents_ExtEventEventHandler([MarshalAs(UnmanagedType.BStr)] ref string szExt, ref short xpos, ref short ypos, [MarshalAs(UnmanagedType.Struct)] ref object varRef);
    [ComVisible(false)]
    public delegate void _DNoteEvents_FormatValueEventHandler([MarshalAs(UnmanagedType.BStr)] string szKey, double dfValue, [MarshalAs(UnmanagedType.BStr)] string szFormat, [MarshalAs(UnmanagedType.BStr)] ref string szText);
    [ComVisible(false)]
    public delegate void _DNoteEvents_FormatValue_IEEventHandler([MarshalAs(UnmanagedType.BStr)] string strKey, double dfValue, [MarshalAs(UnmanagedType.BStr)] string strFormat, [MarshalAs(UnmanagedType.Struct)] ref object strText);
    [ComVisible(false)]
    public delegate void _DNoteEvents_KeyDownEventHandler(ref short KeyCode, short Shift);
    [ComVisible(false)]
    public delegate void _DNoteEvents_MousePosEventHandler(short x, short y);
    [ComVisible(false)]
    public delegate void _DNoteEvents_MultiEventsEventHandler([MarshalAs(UnmanagedType.BStr)] string szEventName, [MarshalAs(UnmanagedType.Struct)] object var1, [MarshalAs(UnmanagedType.Struct)] object var2, [MarshalAs(UnmanagedType.Struct)] ref object varRef);
    [ComVisible(false)]
    public delegate void _DNoteEvents_NotifyBeenUnitedEventHandler([MarshalAs(UnmanagedType.BStr)] string szKey, int nRecordNo, int nEntryNo);
    [ComVisible(false)]
    public delegate void _DNoteEvents_OnReplaceKeyEventHandler([MarshalAs(UnmanagedType.BStr)] string szoldKey, [MarshalAs(UnmanagedType.BStr)] ref string szNewKey, [MarshalAs(UnmanagedType.BStr)] ref string szDisplay);
    /// <summary>
    /// clrText keeps the OLE_COLOR alias, matching QueryData, so a color written here is returned
    /// as the same unsigned value.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DNoteEvents_QueryDataEventHandler([MarshalAs(UnmanagedType.BStr)] string szKey, int nRecordNo, int nEntryNo, [MarshalAs(UnmanagedType.BStr)] ref string szText, [ComAliasName("stdole.OLE_COLOR")] ref uint clrText);
    [ComVisible(false)]
    public delegate void _DNoteEvents_QueryData_IEEventHandler([MarshalAs(UnmanagedType.BStr)] string strQuery, int nRecordNo, int nEntryNo, [MarshalAs(UnmanagedType.Struct)] ref object strText, [MarshalAs(UnmanagedType.Struct)] ref object crText);
    [ComVisible(false)]
    public delegate void _DNoteEvents_QueryDisplayTextEventHandler([MarshalAs(UnmanagedType.BStr)] string szQuery, [MarshalAs(UnmanagedType.BStr)] ref string szDisplay);
    [ComVisible(false)]
    public delegate void _DNoteEvents_QueryExtEntry_IEEventHandler([MarshalAs(UnmanagedType.BStr)] string strKey, int nRecordNo, bool bBegin, int nEntryStart, int nEntryEnd, [MarshalAs(UnmanagedType.Struct)] ref object strText, [MarshalAs(UnmanagedType.Struct)] ref object crText);
    /// <summary>
    /// All six counts are 16-bit shorts, as in SelectChange, so each value passed in lies between
    /// -32768 and 32767.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DNoteEvents_SelectChangeEventHandler(short nTotal, short nUnit, short nRcdLine, short nText, short nRect, short nLine);
}
