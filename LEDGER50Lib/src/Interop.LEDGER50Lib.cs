/*
 * Declares the managed side of a COM ledger component: a dispatch interface for word-list calls,
 * enums of flag and mode values, and a two-part event bridge. A caller subscribes to an event on
 * _DLedger50Events_EventProvider. On the first subscription, Init looks up the component's
 * connection point. Each subscription then gets its own _DLedger50Events_SinkHelper, which is
 * registered with Advise and keeps the returned cookie. The component calls methods on the
 * helpers, and each helper forwards only to the one delegate the provider set on it; removing the
 * last subscription unadvises, releases the connection point and resets state so the next
 * subscription starts from Init again.
 */
namespace LEDGER50Lib
{
    using System;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Threading;

    /// <summary>
    /// Dispatch-only interface (InterfaceType 2 is InterfaceIsIDispatch): calls reach the component
    /// by the DispId on each member, not by declaration order, so reordering methods is harmless
    /// while changing a DispId breaks the binding.
    /// </summary>
    [ComImport, TypeLibType((short) 0x1000), Guid("FDFF13A4-3922-11d3-9362-00403332E72F"), InterfaceType((short) 2)]
    public interface ILdgIFace_Ext
    {
        /// <summary>
        /// Sends strName as a BSTR and varPos as a VARIANT; varPos is Optional, so late-bound
        /// callers may leave it out.
        /// </summary>
        [DispId(2), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool AddWord([MarshalAs(UnmanagedType.BStr)] string strName, [MarshalAs(UnmanagedType.Struct), Optional] object varPos);
        /// <summary>
        /// SpecialName with the get_ prefix gives the shape of an indexed property getter; lIndex
        /// picks the word and the name comes back as a BSTR marshalled to a managed string.
        /// </summary>
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(5)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_WordName(int lIndex);
        /// <summary>
        /// varIndex is marshalled as a VARIANT, so the component receives whatever type the caller
        /// boxes; unlike lIndex in get_WordName, nothing here converts it to int first.
        /// </summary>
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
        bool DeleteWord([MarshalAs(UnmanagedType.Struct)] object varIndex);
    }

    /// <summary>
    /// Several names share each value, so comparisons match by number: Left, ldgAlignLeft and
    /// E_LDG_AlignLeft are the same 0, and a switch using two of them as case labels would not
    /// compile.
    /// </summary>
    public enum E_LDG_Align
    {
        E_LDG_AlignLeft = 0,
        LDG_LEFT = 0, ldgAlignLeft = 0, Left = 0,
        /// <summary>
        /// Right and ALIGN_Right both equal 1; Enum.ToString on a value with several names may
        /// return any one of them, so code should not parse that text back expecting a particular
        /// spelling.
        /// </summary>
        E_LDG_AlignRight = 1,
        LDG_RIGHT = 1, LDG_AlignRight = 1, LDG_ALIGN_RIGHT = 1, ldgAlignRight = 1, Right = 1, ALIGN_Right = 1,
        E_LDG_AlignCenter = 2,
        /// <summary>
        /// MClip is declared as a plain alias of center alignment, value 2, the same as every other
        /// name on this line.
        /// </summary>
        LDG_CENTER = 2, LDG_AlignCenter = 2, LDG_ALIGN_CENTER = 2, ldgAlignCenter = 2, ALIGN_Center = 2, MClip = 2
    }

    /// <summary>
    /// Each member is a distinct single bit, so they can be OR-ed: Hide | NegRed gives 0x90, and (v
    /// &amp; 0x80) != 0 still finds NegRed in it. There is no zero member, so a column with no
    /// flags is just (E_LDG_ColFlag)0.
    /// </summary>
    public enum E_LDG_ColFlag
    {
        E_LDG_ColFlag_Hide = 0x10,
        E_LDG_ColFlag_Lock = 0x20,
        E_LDG_ColFlag_NegRed = 0x80,
        E_LDG_ColFlag_PN = 0x40
    }

    /// <summary>
    /// Values 0 to 5 arrive as the first argument of ExtEvents and tell a handler which kind of
    /// request arg1 to arg3 and result belong to; they are plain numbers, not bits.
    /// </summary>
    public enum E_LDG_ExtEvents_LocaleID
    {
        E_LDG_ExtEvents_LocaleID_Col = 1,
        E_LDG_ExtEvents_LocaleID_Face = 0,
        E_LDG_ExtEvents_LocaleID_PrtPage = 5,
        E_LDG_ExtEvents_LocaleID_Query = 3,
        E_LDG_ExtEvents_LocaleID_Sort = 4,
        E_LDG_ExtEvents_LocaleID_Tip = 2
    }

    /// <summary>
    /// The fourteen members from VirtualMode (1) to AlowAutoMultiSel (0x4000) each take a distinct
    /// single bit, with no member on 0x1000, and can be OR-ed: VirtualMode | MultiSel is 0x201.
    /// </summary>
    public enum E_LDG_LdgFlag
    {
        E_LDG_LdgFlag_AlowAutoMultiSel = 0x4000,
        E_LDG_LdgFlag_AutoMultiSel = 0x2000,
        E_LDG_LdgFlag_BmpDraw = 0x100,
        E_LDG_LdgFlag_CanReposCol = 0x40,
        E_LDG_LdgFlag_DisableCopy = 0x800,
        E_LDG_LdgFlag_EnableSort = 0x80,
        E_LDG_LdgFlag_InstantRefresh = 4,
        E_LDG_LdgFlag_MultiSel = 0x200,
        E_LDG_LdgFlag_NumWarnBound = 0x400,
        E_LDG_LdgFlag_ReserveData = 2,
        E_LDG_LdgFlag_SimpleHead = 0x10,
        E_LDG_LdgFlag_SmoothDrag = 0x20,
        E_LDG_LdgFlag_VirtualMode = 1,
        E_LDG_LdgFlag_WarnBound = 8,
        // Each ledger window sets three switches right after PrefixHeight, under its own names;
        // the names in each of the three places share one value.
        LDG_FLAG_NO_PREFIX_COL = 0x8000, Flag_LDG_HEADER_DRAG = 0x8000, LDG_Flag_fullMergeVertical = 0x8000,
        /// <summary>
        /// The bits 0x8000, 0x10000 and 0x20000 sit above every bit used by the members before
        /// them, so they never collide with those; but the names on each value are aliases, so an
        /// AND test or HasFlag cannot tell, say, LDG_SHOWPREFIX from ldgFlagPage.
        /// </summary>
        LDG_SIDE_HINTEXT = 0x8000, LDG_FLAG_FS_LINK_BACKSOLID = 0x8000, LDG_SHOWPREFIX = 0x8000,
        ldgFlagPage = 0x8000, ldgHideTotalLine = 0x8000, LDG_MultiSeparatorCol = 0x8000,
        LDG_FLAG_NO_AUTO_NEW_ROW = 0x10000, Flag_LDG_SELECTION_LOCK = 0x10000, LDG_Flag_AllowUserSetSize = 0x10000,
        LDG_HEADER_VISIBLE = 0x10000, LDG_FLAG_FS_EXPLORER = 0x10000, LDG_HILITE = 0x10000,
        ldgFlagVert = 0x10000, ldgHideDContent = 0x10000, LDG_GridCol = 0x10000,
        LDG_FLAG_NO_GRID_LINES = 0x20000, Flag_LDG_GRID_ON_TOP = 0x20000, LDG_HIDE_FIXCOL_MBUTTON = 0x20000,
        LDG_FLAG_FS_CELL_UNSEL = 0x20000, LDG_SHOWCURRENTCELL = 0x20000, ldgFlagHorz = 0x20000,
        ldgHideMoreName = 0x20000, LDG_GridRow = 0x20000
    }

    /// <summary>
    /// One bit per side (Left 1, Top 2, Right 4, Bottom 8), so all four OR-ed give 0xF and any
    /// subset is a number from 0 to 15.
    /// </summary>
    public enum E_LDG_Margin
    {
        E_LDG_Margin_Bottom = 8,
        E_LDG_Margin_Left = 1,
        E_LDG_Margin_Right = 4,
        E_LDG_Margin_Top = 2
    }

    /// <summary>
    /// Prev 1, Next 2 and Ext 4 are separate bits, so Prev | Next is 3 and each can be tested on
    /// its own.
    /// </summary>
    public enum E_LDG_PN
    {
        E_LDG_PN_Ext = 4,
        E_LDG_PN_Next = 2,
        E_LDG_PN_Prev = 1
    }

    /// <summary>
    /// Unlike most enums here these are choices, not bits: All is 0, Odd 1, Even 2, and OR-ing Odd
    /// with Even gives 3, which names no member.
    /// </summary>
    public enum E_LDG_PageMode
    {
        E_LDG_PageMode_All = 0,
        E_LDG_PageMode_Even = 2,
        E_LDG_PageMode_Odd = 1
    }

    /// <summary>
    /// Each of the seventeen members takes its own bit, covering every bit from 1 through 0x10000;
    /// AutoWrap (0x8000) and EnableAutoWrap (0x10000) are separate bits, so setting one does not
    /// set the other.
    /// </summary>
    public enum E_LDG_PrtFlag
    {
        E_LDG_PrtFlag_AutoWrap = 0x8000,
        E_LDG_PrtFlag_CenterHorz = 0x10,
        E_LDG_PrtFlag_CenterVert = 0x20,
        E_LDG_PrtFlag_ColorPrint = 1,
        E_LDG_PrtFlag_DisableKeyBtn = 0x4000,
        E_LDG_PrtFlag_DisablePNBtn = 0x2000,
        E_LDG_PrtFlag_EnableAutoWrap = 0x10000,
        E_LDG_PrtFlag_FooterAtPageBottom = 8,
        E_LDG_PrtFlag_GridExtend = 4,
        E_LDG_PrtFlag_Multiline = 0x1000,
        E_LDG_PrtFlag_NotPrtFrame = 0x200,
        E_LDG_PrtFlag_NotPrtHLine = 0x400,
        E_LDG_PrtFlag_NotPrtVLine = 0x800,
        E_LDG_PrtFlag_PhysicPages = 0x80,
        /// <summary>
        /// Shares the number 0x40 with E_LDG_ColFlag_PN, but the enums are different types, so
        /// moving a value between them needs an explicit cast.
        /// </summary>
        E_LDG_PrtFlag_PN = 0x40,
        E_LDG_PrtFlag_SavingPaper = 0x100,
        E_LDG_PrtFlag_WholeHeadFooterPerPage = 2
    }

    /// <summary>
    /// Two choices with no zero member, so a default-initialized field of this type holds 0, which
    /// is neither String nor StrArray.
    /// </summary>
    public enum E_LDG_RowRetStyle
    {
        E_LDG_String = 1,
        E_LDG_StrArray = 2
    }

    /// <summary>
    /// Reverse 1, WindowsDef 2 and Custom 3 are choices, not bits; Reverse | WindowsDef equals
    /// Custom numerically, so these must be compared for equality, not tested with AND.
    /// </summary>
    public enum E_LDG_SelStyle
    {
        E_LDG_SelStyle_Custom = 3,
        E_LDG_SelStyle_Reverse = 1,
        E_LDG_SelStyle_WindowsDef = 2
    }

    /// <summary>
    /// Receives the component's event calls through _DLedger50Events, and each method forwards to
    /// its delegate field only when that field is set. The provider creates one helper per
    /// subscription and sets just one delegate on it, so on any helper every other method finds
    /// null and returns doing nothing.
    /// </summary>
    [TypeLibType((short) 0x10), ClassInterface(ClassInterfaceType.None)]
    public sealed class _DLedger50Events_SinkHelper : _DLedger50Events
    {
        /// <summary>
        /// The delegate fields are public so the provider can set them right after Advise; each
        /// stays null until set.
        /// </summary>
        public _DLedger50Events_ClickEventHandler m_ClickDelegate;
        /// <summary>
        /// Holds the cookie that Advise writes through its out parameter; the provider passes it
        /// back to Unadvise to detach exactly this helper. It is 0 until Advise runs.
        /// </summary>
        public int m_dwCookie = 0;
        public _DLedger50Events_DblClickEventHandler m_DblClickDelegate;
        public _DLedger50Events_ExtEventsEventHandler m_ExtEventsDelegate;
        /// <summary>
        /// Initialized to null like the other delegate fields; the provider sets it only on helpers
        /// made by a FillRow subscription.
        /// </summary>
        public _DLedger50Events_FillRowEventHandler m_FillRowDelegate = null;
        public _DLedger50Events_FormatValueEventHandler m_FormatValueDelegate;
        public _DLedger50Events_KeyDownEventHandler m_KeyDownDelegate;
        public _DLedger50Events_KeyPressEventHandler m_KeyPressDelegate;
        public _DLedger50Events_KeyUpEventHandler m_KeyUpDelegate;
        public _DLedger50Events_MouseDownEventHandler m_MouseDownDelegate;
        public _DLedger50Events_MouseMoveEventHandler m_MouseMoveDelegate;
        public _DLedger50Events_MouseUpEventHandler m_MouseUpDelegate;

        /// <summary>
        /// Internal, so only code in this assembly, such as the event provider, creates helpers.
        /// </summary>
        internal _DLedger50Events_SinkHelper()
        {
        }

        /// <summary>
        /// Click and DblClick carry no data, so the delegate is called with no arguments.
        /// </summary>
        public void Click()
        {
            if (this.m_ClickDelegate != null)
            {
                this.m_ClickDelegate();
            }
        }

        public void DblClick()
        {
            if (this.m_DblClickDelegate != null)
            {
                this.m_DblClickDelegate();
            }
        }

        /// <summary>
        /// result is by ref: whatever the handler writes reaches the component after the call, and
        /// with no handler result keeps the value the component passed in. localeId tells which
        /// kind of request arg1 to arg3 describe.
        /// </summary>
        public void ExtEvents(E_LDG_ExtEvents_LocaleID localeId, object arg1, object arg2, object arg3, ref object result)
        {
            if (this.m_ExtEventsDelegate != null)
            {
                this.m_ExtEventsDelegate(localeId, arg1, arg2, arg3, ref result);
            }
        }

        /// <summary>
        /// The three ref parameters carry a row's data back: the handler for row can set rowData,
        /// value1 and value2, and with no handler they return unchanged.
        /// </summary>
        public void FillRow(int row, ref string rowData, ref uint value1, ref uint value2)
        {
            if (this.m_FillRowDelegate != null)
            {
                this.m_FillRowDelegate(row, ref rowData, ref value1, ref value2);
            }
        }

        /// <summary>
        /// The handler can set result to the text for value under format; with no handler, result
        /// is left as passed in.
        /// </summary>
        public void FormatValue(object value, string format, ref string result)
        {
            if (this.m_FormatValueDelegate != null)
            {
                this.m_FormatValueDelegate(value, format, ref result);
            }
        }

        /// <summary>
        /// keyCode is by ref, so a handler can change the key code the component sees after the
        /// event; shift is by value and changes to it do not return.
        /// </summary>
        public void KeyDown(ref short keyCode, short shift)
        {
            if (this.m_KeyDownDelegate != null)
            {
                this.m_KeyDownDelegate(ref keyCode, shift);
            }
        }

        /// <summary>
        /// keyAscii is by ref, so a handler can replace the character the component goes on to use.
        /// </summary>
        public void KeyPress(ref short keyAscii)
        {
            if (this.m_KeyPressDelegate != null)
            {
                this.m_KeyPressDelegate(ref keyAscii);
            }
        }

        public void KeyUp(ref short keyCode, short shift)
        {
            if (this.m_KeyUpDelegate != null)
            {
                this.m_KeyUpDelegate(ref keyCode, shift);
            }
        }

        /// <summary>
        /// The mouse events pass button, shift and the x, y position by value, so handler changes
        /// to them do not return to the component.
        /// </summary>
        public void MouseDown(short button, short shift, int x, int y)
        {
            if (this.m_MouseDownDelegate != null)
            {
                this.m_MouseDownDelegate(button, shift, x, y);
            }
        }

        public void MouseMove(short button, short shift, int x, int y)
        {
            if (this.m_MouseMoveDelegate != null)
            {
                this.m_MouseMoveDelegate(button, shift, x, y);
            }
        }

        public void MouseUp(short button, short shift, int x, int y)
        {
            if (this.m_MouseUpDelegate != null)
            {
                this.m_MouseUpDelegate(button, shift, x, y);
            }
        }
    }

    internal sealed partial class _DLedger50Events_EventProvider : _DLedger50Events_Event, IDisposable
    {
        /// <summary>
        /// One entry per subscription across all eleven events, so Count mixes event kinds; it is
        /// null before the first add and again after the last remove.
        /// </summary>
        private ArrayList m_aEventSinkHelpers = null;
        /// <summary>
        /// Null whenever no subscription is active; the add accessors test this field to decide
        /// whether Init must run first.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint = null;
        /// <summary>
        /// Set once in the constructor and kept for the provider's lifetime; Init asks it for the
        /// connection point each time subscriptions restart from zero.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;

        public _DLedger50Events_EventProvider(object container)
        {
            // The explicit cast throws InvalidCastException if container does not implement
            // IConnectionPointContainer, so an unsuitable object fails at construction rather than
            // on the first subscription.
            this.m_ConnectionPointContainer = (IConnectionPointContainer) container;
        }

        /// <summary>
        /// Every event below repeats this add and remove pattern and differs only in which delegate
        /// field of the helper it sets or matches.
        /// </summary>
        public event _DLedger50Events_ClickEventHandler Click
        {
            add
            {
                // Locks on the provider instance, so adds and removes on any of its events run one
                // at a time and see the list and connection point in step.
                Monitor.Enter(this);
                try
                {
                    // Lazy start: the connection point and the list are created together by Init
                    // on the first add, or on the first add after everything was removed.
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    // A fresh helper per subscription, even when the same delegate is added twice;
                    // the component then calls each helper, so a delegate added twice runs twice
                    // per event.
                    _DLedger50Events_SinkHelper helper = new _DLedger50Events_SinkHelper();
                    // Advise registers the helper with the component and fills its cookie; if
                    // Advise throws, the helper never enters the list and finally still releases
                    // the lock.
                    this.m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                    // The delegate is set after Advise, so an event fired in between reaches a
                    // helper whose field is still null and is skipped by its null check.
                    helper.m_ClickDelegate = value;
                    // The list keeps the helper and its cookie reachable, which remove needs in
                    // order to find and Unadvise it.
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            // Removes one subscription of value: the first helper whose Click delegate equals it.
            // If nothing matches, the call changes nothing.
            remove
            {
                Monitor.Enter(this);
                try
                {
                    // The list is null before any add and after the last remove, and this check
                    // makes remove do nothing in those states.
                    if (this.m_aEventSinkHelpers != null)
                    {
                        // count is read before RemoveAt, and the loop returns right after a
                        // removal, so the shrinking list is never indexed past its end.
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            _DLedger50Events_SinkHelper helper = (_DLedger50Events_SinkHelper) this.m_aEventSinkHelpers[i];
                            // Delegate Equals compares target and method, so a newly created
                            // delegate for the same handler method on the same object still
                            // matches.
                            if ((helper.m_ClickDelegate != null) && helper.m_ClickDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                // Unadvise with the stored cookie detaches just this helper; other
                                // helpers on the connection point keep receiving calls.
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                // count is the size before removal, so count <= 1 means the list
                                // is now empty. With a Click and a KeyUp subscription, removing
                                // Click sees count 2 and keeps the connection; removing KeyUp then
                                // sees count 1 and releases it.
                                if (count <= 1)
                                {
                                    // ReleaseComObject drops the runtime wrapper's reference to
                                    // the connection point; nulling both fields makes the next add
                                    // run Init again.
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                // Returns after the first match, so a delegate added twice needs
                                // two removes to detach fully.
                                return;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        public event _DLedger50Events_DblClickEventHandler DblClick
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    _DLedger50Events_SinkHelper helper = new _DLedger50Events_SinkHelper();
                    this.m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                    helper.m_DblClickDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            _DLedger50Events_SinkHelper helper = (_DLedger50Events_SinkHelper) this.m_aEventSinkHelpers[i];
                            if ((helper.m_DblClickDelegate != null) && helper.m_DblClickDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                return;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// The handler is stored in m_ExtEventsDelegate, and the ref result it writes flows back to
        /// the component through the helper.
        /// </summary>
        public event _DLedger50Events_ExtEventsEventHandler ExtEvents
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    _DLedger50Events_SinkHelper helper = new _DLedger50Events_SinkHelper();
                    this.m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                    helper.m_ExtEventsDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            _DLedger50Events_SinkHelper helper = (_DLedger50Events_SinkHelper) this.m_aEventSinkHelpers[i];
                            if ((helper.m_ExtEventsDelegate != null) && helper.m_ExtEventsDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                return;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Helpers created here carry only m_FillRowDelegate, so rows are filled through that
        /// delegate alone; FillRow calls on helpers made for other events leave the ref values
        /// untouched.
        /// </summary>
        public event _DLedger50Events_FillRowEventHandler FillRow
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    _DLedger50Events_SinkHelper helper = new _DLedger50Events_SinkHelper();
                    this.m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                    helper.m_FillRowDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            _DLedger50Events_SinkHelper helper = (_DLedger50Events_SinkHelper) this.m_aEventSinkHelpers[i];
                            if ((helper.m_FillRowDelegate != null) && helper.m_FillRowDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                return;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        public event _DLedger50Events_FormatValueEventHandler FormatValue
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    _DLedger50Events_SinkHelper helper = new _DLedger50Events_SinkHelper();
                    this.m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                    helper.m_FormatValueDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            _DLedger50Events_SinkHelper helper = (_DLedger50Events_SinkHelper) this.m_aEventSinkHelpers[i];
                            if ((helper.m_FormatValueDelegate != null) && helper.m_FormatValueDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                return;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// KeyDown and KeyUp use separate fields, so removing a delegate from KeyDown never
        /// detaches it from KeyUp, even when the same delegate was added to both.
        /// </summary>
        public event _DLedger50Events_KeyDownEventHandler KeyDown
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    _DLedger50Events_SinkHelper helper = new _DLedger50Events_SinkHelper();
                    this.m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                    helper.m_KeyDownDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            _DLedger50Events_SinkHelper helper = (_DLedger50Events_SinkHelper) this.m_aEventSinkHelpers[i];
                            if ((helper.m_KeyDownDelegate != null) && helper.m_KeyDownDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                return;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        public event _DLedger50Events_KeyPressEventHandler KeyPress
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    _DLedger50Events_SinkHelper helper = new _DLedger50Events_SinkHelper();
                    this.m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                    helper.m_KeyPressDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            _DLedger50Events_SinkHelper helper = (_DLedger50Events_SinkHelper) this.m_aEventSinkHelpers[i];
                            if ((helper.m_KeyPressDelegate != null) && helper.m_KeyPressDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                return;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        public event _DLedger50Events_KeyUpEventHandler KeyUp
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    _DLedger50Events_SinkHelper helper = new _DLedger50Events_SinkHelper();
                    this.m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                    helper.m_KeyUpDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            _DLedger50Events_SinkHelper helper = (_DLedger50Events_SinkHelper) this.m_aEventSinkHelpers[i];
                            if ((helper.m_KeyUpDelegate != null) && helper.m_KeyUpDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                return;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        public event _DLedger50Events_MouseDownEventHandler MouseDown
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    _DLedger50Events_SinkHelper helper = new _DLedger50Events_SinkHelper();
                    this.m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                    helper.m_MouseDownDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            _DLedger50Events_SinkHelper helper = (_DLedger50Events_SinkHelper) this.m_aEventSinkHelpers[i];
                            if ((helper.m_MouseDownDelegate != null) && helper.m_MouseDownDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                return;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Each MouseMove subscription adds its own connection-point registration, so the component
        /// delivers every move to each subscribed helper separately.
        /// </summary>
        public event _DLedger50Events_MouseMoveEventHandler MouseMove
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    _DLedger50Events_SinkHelper helper = new _DLedger50Events_SinkHelper();
                    this.m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                    helper.m_MouseMoveDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            _DLedger50Events_SinkHelper helper = (_DLedger50Events_SinkHelper) this.m_aEventSinkHelpers[i];
                            if ((helper.m_MouseMoveDelegate != null) && helper.m_MouseMoveDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                return;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        public event _DLedger50Events_MouseUpEventHandler MouseUp
        {
            add
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    _DLedger50Events_SinkHelper helper = new _DLedger50Events_SinkHelper();
                    this.m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                    helper.m_MouseUpDelegate = value;
                    this.m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            _DLedger50Events_SinkHelper helper = (_DLedger50Events_SinkHelper) this.m_aEventSinkHelpers[i];
                            if ((helper.m_MouseUpDelegate != null) && helper.m_MouseUpDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(i);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count <= 1)
                                {
                                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                    this.m_ConnectionPoint = null;
                                    this.m_aEventSinkHelpers = null;
                                }
                                return;
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Runs the provider's Finalize cleanup at once, then GC.SuppressFinalize keeps the runtime
        /// from running the finalizer again later.
        /// </summary>
        public void Dispose()
        {
            this.Finalize();
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Called only from the add accessors, while the lock is held and the connection point is
        /// null; it also replaces the helper list with a new empty one.
        /// </summary>
        private void Init()
        {
            IConnectionPoint ppCP = null;
            // riid holds the interface ID of the outgoing event interface, built from its 16
            // bytes; FindConnectionPoint needs it to select that interface among the container's
            // connection points.
            Guid riid = new Guid(new byte[] { 
                0xe5, 0x7a, 0x9f, 0x70, 0x49, 0xe0, 210, 0x11, 0x93, 0x62, 0, 0x40, 0x33, 50, 231, 0x2f
             });
            // The connection point comes back through ppCP; storing it lets every later Advise and
            // Unadvise use the same point until the last remove releases it.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out ppCP);
            this.m_ConnectionPoint = (IConnectionPoint) ppCP;
            // A new list is created only here, so the list and the connection point are both null
            // or both set.
            this.m_aEventSinkHelpers = new ArrayList();
        }
    }
}
