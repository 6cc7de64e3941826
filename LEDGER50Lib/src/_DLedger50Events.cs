/*
 * Declares the ledger control's outgoing dispatch interface, one delegate per event with matching
 * parameters, and the .NET event interface that ComEventInterface ties to
 * _DLedger50Events_EventProvider. Ledger50Class exposes these as extern events, so the runtime
 * routes an added handler to the provider. The provider's Finalize later unadvises the cookie that
 * each sink helper holds and releases the connection point. The dispatch methods, the delegates,
 * the interface events and the class events each list the same eleven events.
 */
namespace LEDGER50Lib
{
    using System;
    using System.Runtime.InteropServices;
    using System.Threading;

    /// <summary>
    /// Outgoing event interface of the control. Its IID is the one the event provider's Init
    /// looks up; the methods are the ones _DLedger50Events_SinkHelper implements.
    /// </summary>
    [ComImport, Guid("709F7AE5-E049-11D2-9362-00403332E72F"), TypeLibType((short) 0x1010), InterfaceType((short) 2)]
    public interface _DLedger50Events
    {
        /// <summary>
        /// Click through MouseUp carry the stock OLE event dispatch ids -600 to -607, which hosts
        /// know without this interface; the three custom events below have no DispId attribute
        /// here.
        /// </summary>
        [DispId(-600)] void Click();
        [DispId(-601)] void DblClick();
        /// <summary>
        /// result is passed by reference, so a value a handler assigns goes back to whoever raised
        /// the event.
        /// </summary>
        void ExtEvents(E_LDG_ExtEvents_LocaleID localeId, object arg1, object arg2, object arg3, ref object result);
        /// <summary>
        /// rowData, value1 and value2 are all ref, so the handler supplies the row's contents for
        /// the given row number instead of only being told about it.
        /// </summary>
        void FillRow(int row, ref string rowData, ref uint value1, ref uint value2);
        void FormatValue(object value, string format, ref string result);
        [DispId(-602)] void KeyDown(ref short keyCode, short shift);
        [DispId(-603)] void KeyPress(ref short keyAscii);
        [DispId(-604)] void KeyUp(ref short keyCode, short shift);
        [DispId(-605)] void MouseDown(short button, short shift, int x, int y);
        [DispId(-606)] void MouseMove(short button, short shift, int x, int y);
        [DispId(-607)] void MouseUp(short button, short shift, int x, int y);
    }

    /// <summary>
    /// Each delegate copies its dispatch method's parameters, ref modifiers included, so a handler
    /// can change the same values the method receives by reference.
    /// </summary>
    public delegate void _DLedger50Events_ClickEventHandler();
    public delegate void _DLedger50Events_DblClickEventHandler();
    public delegate void _DLedger50Events_ExtEventsEventHandler(E_LDG_ExtEvents_LocaleID localeId, object arg1, object arg2, object arg3, ref object result);
    public delegate void _DLedger50Events_FillRowEventHandler(int row, ref string rowData, ref uint value1, ref uint value2);
    public delegate void _DLedger50Events_FormatValueEventHandler(object value, string format, ref string result);
    public delegate void _DLedger50Events_KeyDownEventHandler(ref short keyCode, short shift);
    public delegate void _DLedger50Events_KeyPressEventHandler(ref short keyAscii);
    public delegate void _DLedger50Events_KeyUpEventHandler(ref short keyCode, short shift);
    public delegate void _DLedger50Events_MouseDownEventHandler(short button, short shift, int x, int y);
    public delegate void _DLedger50Events_MouseMoveEventHandler(short button, short shift, int x, int y);
    public delegate void _DLedger50Events_MouseUpEventHandler(short button, short shift, int x, int y);

    /// <summary>
    /// Pairs these .NET events with the dispatch interface and the provider that connects them;
    /// ComVisible(false) keeps the interface out of COM, and flag 0x10 marks it hidden.
    /// </summary>
    [ComEventInterface(typeof(_DLedger50Events), typeof(_DLedger50Events_EventProvider)), ComVisible(false), TypeLibType((short) 0x10)]
    public interface _DLedger50Events_Event
    {
        event _DLedger50Events_ClickEventHandler Click;
        event _DLedger50Events_DblClickEventHandler DblClick;
        event _DLedger50Events_ExtEventsEventHandler ExtEvents;
        event _DLedger50Events_FillRowEventHandler FillRow;
        event _DLedger50Events_FormatValueEventHandler FormatValue;
        event _DLedger50Events_KeyDownEventHandler KeyDown;
        event _DLedger50Events_KeyPressEventHandler KeyPress;
        event _DLedger50Events_KeyUpEventHandler KeyUp;
        event _DLedger50Events_MouseDownEventHandler MouseDown;
        event _DLedger50Events_MouseMoveEventHandler MouseMove;
        event _DLedger50Events_MouseUpEventHandler MouseUp;
    }

    internal sealed partial class _DLedger50Events_EventProvider
    {
        /// <summary>
        /// Called by Dispose: unadvises every sink and releases the connection point.
        /// </summary>
#pragma warning disable 465
        public void Finalize()
#pragma warning restore 465
        {
            // Locks on the provider itself, so other code that takes the same lock cannot change
            // the sinks or the connection point during teardown.
            Monitor.Enter(this);
            try
            {
                // When it is null there is nothing to unadvise or release.
                if (this.m_ConnectionPoint != null)
                {
                    foreach (_DLedger50Events_SinkHelper helper in this.m_aEventSinkHelpers)
                    {
                        // Each helper keeps the cookie from its own advise, and unadvising by that
                        // cookie detaches just that helper.
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                    }
                    // Drops the runtime wrapper's reference to the connection point now rather
                    // than at garbage collection.
                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                }
            }
            catch (Exception)
            {
            }
            finally
            {
                Monitor.Exit(this);
            }
        }
    }

    public partial class Ledger50Class
    {
        /// <summary>
        /// Extern with no body: the runtime supplies add and remove through the ComEventInterface
        /// attribute on _DLedger50Events_Event, which Ledger50Class lists among its interfaces.
        /// </summary>
        public virtual extern event _DLedger50Events_ClickEventHandler Click;
        public virtual extern event _DLedger50Events_DblClickEventHandler DblClick;
        public virtual extern event _DLedger50Events_ExtEventsEventHandler ExtEvents;
        public virtual extern event _DLedger50Events_FillRowEventHandler FillRow;
        public virtual extern event _DLedger50Events_FormatValueEventHandler FormatValue;
        public virtual extern event _DLedger50Events_KeyDownEventHandler KeyDown;
        public virtual extern event _DLedger50Events_KeyPressEventHandler KeyPress;
        public virtual extern event _DLedger50Events_KeyUpEventHandler KeyUp;
        public virtual extern event _DLedger50Events_MouseDownEventHandler MouseDown;
        public virtual extern event _DLedger50Events_MouseMoveEventHandler MouseMove;
        public virtual extern event _DLedger50Events_MouseUpEventHandler MouseUp;
    }
}
