/*
 * Gives the note control a coclass interface and .NET events. Because Note carries
 * CoClass(NoteClass), new Note() creates a NoteClass, and the caller reaches both its methods and
 * its events through Note. The runtime routes handlers added to the fifteen events of
 * _DNoteEvents_Event to _DNoteEvents_EventProvider. There, explicit event accessors forward each
 * handler to a matching add_ or remove_ method. The provider's Finalize unadvises the cookie of
 * every sink helper and releases the connection point.
 */
namespace NOTELib
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interface: the control's methods and its events under one name.
    /// </summary>
    [ComImport, Guid("ABE179A4-E382-11D2-942B-0000E87770A3"), CoClass(typeof(NoteClass))]
    public interface Note : _DNote, _DNoteEvents_Event
    {
    }

    /// <summary>
    /// The control's events as .NET events; _DNoteEvents_EventProvider connects them to the control.
    /// </summary>
    [ComEventInterface(typeof(_DNoteEvents), typeof(_DNoteEvents_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface _DNoteEvents_Event
    {
        /// <summary>
        /// The same fifteen events are declared extern on NoteClass and implemented explicitly by
        /// _DNoteEvents_EventProvider, so an event added or removed here must also change in both
        /// of those lists.
        /// </summary>
        event _DNoteEvents_KeyDownEventHandler KeyDown;
        event _DNoteEvents_FormatValueEventHandler FormatValue;
        event _DNoteEvents_SelectChangeEventHandler SelectChange;
        event _DNoteEvents_ClickEventHandler Click;
        event _DNoteEvents_DblClickEventHandler DblClick;
        event _DNoteEvents_QueryDataEventHandler QueryData;
        event _DNoteEvents_MultiEventsEventHandler MultiEvents;
        event _DNoteEvents_MousePosEventHandler MousePos;
        event _DNoteEvents_QueryDisplayTextEventHandler QueryDisplayText;
        event _DNoteEvents_ExtEventEventHandler ExtEvent;
        event _DNoteEvents_OnReplaceKeyEventHandler OnReplaceKey;
        event _DNoteEvents_NotifyBeenUnitedEventHandler NotifyBeenUnited;
        event _DNoteEvents_FormatValue_IEEventHandler FormatValue_IE;
        event _DNoteEvents_QueryData_IEEventHandler QueryData_IE;
        event _DNoteEvents_QueryExtEntry_IEEventHandler QueryExtEntry_IE;
    }

    public partial class NoteClass
    {
        /// <summary>
        /// Declared extern with no body, so the add and remove accessors come from the runtime, not
        /// from C# code.
        /// </summary>
        public virtual extern event _DNoteEvents_KeyDownEventHandler KeyDown;
        public virtual extern event _DNoteEvents_FormatValueEventHandler FormatValue;
        public virtual extern event _DNoteEvents_SelectChangeEventHandler SelectChange;
        public virtual extern event _DNoteEvents_ClickEventHandler Click;
        public virtual extern event _DNoteEvents_DblClickEventHandler DblClick;
        public virtual extern event _DNoteEvents_QueryDataEventHandler QueryData;
        public virtual extern event _DNoteEvents_MultiEventsEventHandler MultiEvents;
        public virtual extern event _DNoteEvents_MousePosEventHandler MousePos;
        public virtual extern event _DNoteEvents_QueryDisplayTextEventHandler QueryDisplayText;
        public virtual extern event _DNoteEvents_ExtEventEventHandler ExtEvent;
        public virtual extern event _DNoteEvents_OnReplaceKeyEventHandler OnReplaceKey;
        public virtual extern event _DNoteEvents_NotifyBeenUnitedEventHandler NotifyBeenUnited;
        public virtual extern event _DNoteEvents_FormatValue_IEEventHandler FormatValue_IE;
        public virtual extern event _DNoteEvents_QueryData_IEEventHandler QueryData_IE;
        public virtual extern event _DNoteEvents_QueryExtEntry_IEEventHandler QueryExtEntry_IE;
    }

    internal sealed partial class _DNoteEvents_EventProvider
    {
        /// <summary>
        /// Implemented explicitly so that the accessor names the compiler generates cannot collide
        /// with the provider's own add_KeyDown and remove_KeyDown methods; callers reach these only
        /// through _DNoteEvents_Event, and each accessor just forwards the handler.
        /// </summary>
        event _DNoteEvents_KeyDownEventHandler _DNoteEvents_Event.KeyDown { add { add_KeyDown(value); } remove { remove_KeyDown(value); } }
        event _DNoteEvents_FormatValueEventHandler _DNoteEvents_Event.FormatValue { add { add_FormatValue(value); } remove { remove_FormatValue(value); } }
        event _DNoteEvents_SelectChangeEventHandler _DNoteEvents_Event.SelectChange { add { add_SelectChange(value); } remove { remove_SelectChange(value); } }
        event _DNoteEvents_ClickEventHandler _DNoteEvents_Event.Click { add { add_Click(value); } remove { remove_Click(value); } }
        event _DNoteEvents_DblClickEventHandler _DNoteEvents_Event.DblClick { add { add_DblClick(value); } remove { remove_DblClick(value); } }
        event _DNoteEvents_QueryDataEventHandler _DNoteEvents_Event.QueryData { add { add_QueryData(value); } remove { remove_QueryData(value); } }
        event _DNoteEvents_MultiEventsEventHandler _DNoteEvents_Event.MultiEvents { add { add_MultiEvents(value); } remove { remove_MultiEvents(value); } }
        event _DNoteEvents_MousePosEventHandler _DNoteEvents_Event.MousePos { add { add_MousePos(value); } remove { remove_MousePos(value); } }
        event _DNoteEvents_QueryDisplayTextEventHandler _DNoteEvents_Event.QueryDisplayText { add { add_QueryDisplayText(value); } remove { remove_QueryDisplayText(value); } }
        event _DNoteEvents_ExtEventEventHandler _DNoteEvents_Event.ExtEvent { add { add_ExtEvent(value); } remove { remove_ExtEvent(value); } }
        event _DNoteEvents_OnReplaceKeyEventHandler _DNoteEvents_Event.OnReplaceKey { add { add_OnReplaceKey(value); } remove { remove_OnReplaceKey(value); } }
        event _DNoteEvents_NotifyBeenUnitedEventHandler _DNoteEvents_Event.NotifyBeenUnited { add { add_NotifyBeenUnited(value); } remove { remove_NotifyBeenUnited(value); } }
        event _DNoteEvents_FormatValue_IEEventHandler _DNoteEvents_Event.FormatValue_IE { add { add_FormatValue_IE(value); } remove { remove_FormatValue_IE(value); } }
        event _DNoteEvents_QueryData_IEEventHandler _DNoteEvents_Event.QueryData_IE { add { add_QueryData_IE(value); } remove { remove_QueryData_IE(value); } }
        event _DNoteEvents_QueryExtEntry_IEEventHandler _DNoteEvents_Event.QueryExtEntry_IE { add { add_QueryExtEntry_IE(value); } remove { remove_QueryExtEntry_IE(value); } }

        /// <summary>
        /// Disconnects every sink still advised and releases the connection point. Dispose calls it;
        /// errors from a control already gone are ignored.
        /// </summary>
#pragma warning disable CS0465 // a plain method, not the destructor: Dispose calls it by name
        public void Finalize()
        {
            // Locks on the provider itself, so teardown cannot interleave with other code that
            // takes the same lock.
            System.Threading.Monitor.Enter(this);
            // Any exception from Unadvise or ReleaseComObject is caught and dropped below, so this
            // method does not throw to its caller.
            try
            {
                // When it is null, nothing is unadvised or released, and the method only takes and
                // drops the lock.
                if (m_ConnectionPoint != null)
                {
                    // Each helper's m_dwCookie identifies its own advise, so unadvising by it
                    // detaches exactly that helper; the helper list itself is not cleared.
                    foreach (_DNoteEvents_SinkHelper helper in m_aEventSinkHelpers)
                        m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                    // Releases the runtime wrapper's reference now rather than leaving it for
                    // garbage collection.
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                }
            }
            catch (Exception)
            {
            }
            finally
            {
                // In finally, so the lock taken at the start is freed on every path.
                System.Threading.Monitor.Exit(this);
            }
        }
    }
}
