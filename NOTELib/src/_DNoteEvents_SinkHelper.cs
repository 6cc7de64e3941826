/*
 * Receives the calls made through the _DNoteEvents interface and forwards each one to its own
 * public delegate field, with one field per event method. Each method does nothing when its
 * delegate is null. Otherwise it invokes the delegate with the same arguments, so any by-reference
 * value the handler writes goes back to the caller. The constructor is internal, so only code in
 * this assembly can create a sink and fill in its delegates and m_dwCookie, which nothing here
 * reads.
 */
namespace NOTELib
{
    /// <summary>
    /// FHidden hides the type in the type library. ClassInterfaceType.None means no class interface
    /// is generated, so COM callers reach this object only through the _DNoteEvents interface it
    /// implements.
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class _DNoteEvents_SinkHelper : _DNoteEvents
    {
        /// <summary>
        /// These are plain public fields rather than events, so any holder of the sink can
        /// overwrite a handler. A combined multicast delegate runs every target in order, and
        /// by-reference values pass from one target to the next.
        /// </summary>
        public _DNoteEvents_KeyDownEventHandler m_KeyDownDelegate;
        public _DNoteEvents_FormatValueEventHandler m_FormatValueDelegate;
        public _DNoteEvents_SelectChangeEventHandler m_SelectChangeDelegate;
        public _DNoteEvents_ClickEventHandler m_ClickDelegate;
        public _DNoteEvents_DblClickEventHandler m_DblClickDelegate;
        public _DNoteEvents_QueryDataEventHandler m_QueryDataDelegate;
        public _DNoteEvents_MultiEventsEventHandler m_MultiEventsDelegate;
        public _DNoteEvents_MousePosEventHandler m_MousePosDelegate;
        public _DNoteEvents_QueryDisplayTextEventHandler m_QueryDisplayTextDelegate;
        public _DNoteEvents_ExtEventEventHandler m_ExtEventDelegate;
        public _DNoteEvents_OnReplaceKeyEventHandler m_OnReplaceKeyDelegate;
        public _DNoteEvents_NotifyBeenUnitedEventHandler m_NotifyBeenUnitedDelegate;
        public _DNoteEvents_FormatValue_IEEventHandler m_FormatValue_IEDelegate;
        public _DNoteEvents_QueryData_IEEventHandler m_QueryData_IEDelegate;
        public _DNoteEvents_QueryExtEntry_IEEventHandler m_QueryExtEntry_IEDelegate;
        /// <summary>
        /// The constructor sets this to zero and no method in the class touches it again; it is
        /// kept here for whoever stores the sink.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// a is passed by reference, so a handler can replace the first value. With no handler, a
        /// keeps whatever the caller passed in.
        /// </summary>
        public void KeyDown(ref short a, short b)
        {
            if (m_KeyDownDelegate != null)
            {
                m_KeyDownDelegate(ref a, b);
                return;
            }
        }

        /// <summary>
        /// d is the only value returned to the caller. If no delegate is set, d comes back
        /// unchanged from what was passed.
        /// </summary>
        public void FormatValue(string a, double b, string c, ref string d)
        {
            if (m_FormatValueDelegate != null)
            {
                m_FormatValueDelegate(a, b, c, ref d);
                return;
            }
        }

        public void SelectChange(short a, short b, short c, short d, short e, short f)
        {
            if (m_SelectChangeDelegate != null)
            {
                m_SelectChangeDelegate(a, b, c, d, e, f);
                return;
            }
        }

        /// <summary>
        /// Click and DblClick carry no arguments, so the delegate call is the whole effect.
        /// </summary>
        public void Click()
        {
            if (m_ClickDelegate != null)
            {
                m_ClickDelegate();
                return;
            }
        }

        public void DblClick()
        {
            if (m_DblClickDelegate != null)
            {
                m_DblClickDelegate();
                return;
            }
        }

        /// <summary>
        /// Both d and e are written back. A null delegate leaves both exactly as the caller
        /// supplied them.
        /// </summary>
        public void QueryData(string a, int b, int c, ref string d, ref uint e)
        {
            if (m_QueryDataDelegate != null)
            {
                m_QueryDataDelegate(a, b, c, ref d, ref e);
                return;
            }
        }

        /// <summary>
        /// MarshalAs UnmanagedType.Struct marshals these object parameters as VARIANTs. Only d is
        /// by reference and can carry a handler's result back.
        /// </summary>
        public void MultiEvents(string a, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object b, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object c, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object d)
        {
            if (m_MultiEventsDelegate != null)
            {
                m_MultiEventsDelegate(a, b, c, ref d);
                return;
            }
        }

        public void MousePos(short a, short b)
        {
            if (m_MousePosDelegate != null)
            {
                m_MousePosDelegate(a, b);
                return;
            }
        }

        public void QueryDisplayText(string a, ref string b)
        {
            if (m_QueryDisplayTextDelegate != null)
            {
                m_QueryDisplayTextDelegate(a, ref b);
                return;
            }
        }

        /// <summary>
        /// All four parameters are by reference, so a handler may change any of them, including the
        /// incoming string and both short values.
        /// </summary>
        public void ExtEvent(ref string a, ref short b, ref short c, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object d)
        {
            if (m_ExtEventDelegate != null)
            {
                m_ExtEventDelegate(ref a, ref b, ref c, ref d);
                return;
            }
        }

        /// <summary>
        /// a is input only, while b and c are in/out. With no handler, both come back untouched.
        /// </summary>
        public void OnReplaceKey(string a, ref string b, ref string c)
        {
            if (m_OnReplaceKeyDelegate != null)
            {
                m_OnReplaceKeyDelegate(a, ref b, ref c);
                return;
            }
        }

        public void NotifyBeenUnited(string a, int b, int c)
        {
            if (m_NotifyBeenUnitedDelegate != null)
            {
                m_NotifyBeenUnitedDelegate(a, b, c);
                return;
            }
        }

        /// <summary>
        /// This matches FormatValue except that the output d is a VARIANT object instead of a
        /// string, so the handler may return a value of any type.
        /// </summary>
        public void FormatValue_IE(string a, double b, string c, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object d)
        {
            if (m_FormatValue_IEDelegate != null)
            {
                m_FormatValue_IEDelegate(a, b, c, ref d);
                return;
            }
        }

        /// <summary>
        /// This matches QueryData, but both outputs d and e are VARIANT objects passed by
        /// reference.
        /// </summary>
        public void QueryData_IE(string a, int b, int c, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object d, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object e)
        {
            if (m_QueryData_IEDelegate != null)
            {
                m_QueryData_IEDelegate(a, b, c, ref d, ref e);
                return;
            }
        }

        /// <summary>
        /// Five inputs precede two by-reference VARIANT outputs, f and g. The bool c is marshalled
        /// with the default bool rules because it has no MarshalAs attribute.
        /// </summary>
        public void QueryExtEntry_IE(string a, int b, bool c, int d, int e, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object f, [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object g)
        {
            if (m_QueryExtEntry_IEDelegate != null)
            {
                m_QueryExtEntry_IEDelegate(a, b, c, d, e, ref f, ref g);
                return;
            }
        }

        /// <summary>
        /// Every delegate starts null, so each event method is a no-op until code in this assembly
        /// assigns a handler.
        /// </summary>
        internal _DNoteEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_KeyDownDelegate = null;
            m_FormatValueDelegate = null;
            m_SelectChangeDelegate = null;
            m_ClickDelegate = null;
            m_DblClickDelegate = null;
            m_QueryDataDelegate = null;
            m_MultiEventsDelegate = null;
            m_MousePosDelegate = null;
            m_QueryDisplayTextDelegate = null;
            m_ExtEventDelegate = null;
            m_OnReplaceKeyDelegate = null;
            m_NotifyBeenUnitedDelegate = null;
            m_FormatValue_IEDelegate = null;
            m_QueryData_IEDelegate = null;
            m_QueryExtEntry_IEDelegate = null;
        }
    }
}
