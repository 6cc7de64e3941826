/*
 * Connects .NET event handlers to the connection point that a COM object exposes for the
 * IActiveBar2Events outgoing interface. The constructor only keeps the connection point container,
 * and the first add_ call of any event runs Init, which looks up the connection point and starts
 * an empty list of sink helpers. Each add_ call creates its own IActiveBar2Events_SinkHelper,
 * registers it with Advise, stores the returned cookie and the handler in that helper, and appends
 * it to the shared list. Each remove_ call finds the first helper holding an equal handler in that
 * event's slot, drops it from the list and unadvises its cookie; when that helper was the last
 * one, the connection point is released and both fields return to null, so a later add starts from
 * Init again. Every add and remove runs under a lock on the provider, and Dispose runs Finalize
 * and then suppresses finalization.
 */
namespace ActiveBar2Library
{
    using System;
    using System.Runtime.InteropServices;
    using System.Collections;
    using System.Runtime.InteropServices.ComTypes;


    [ClassInterface(ClassInterfaceType.None)]
    internal sealed partial class IActiveBar2Events_EventProvider :
            IActiveBar2Events_Event,
            IDisposable
    {
        /// <summary>
        /// Cached connection point for the event interface. It is null before the first add and
        /// again after the last handler is removed, and every add_ method tests exactly this field
        /// to decide whether Init must run first.
        /// </summary>
        IConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Holds one IActiveBar2Events_SinkHelper per successful add_ call, for all events in one
        /// list. Init creates it and the last removal sets it to null, so in the shown code it is
        /// non-null exactly while m_ConnectionPoint is non-null.
        /// </summary>
        ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Set once by the constructor and never cleared here; Init queries it each time the
        /// connection point has been released and a new handler arrives.
        /// </summary>
        IConnectionPointContainer m_ConnectionPointContainer;


        /// <summary>
        /// Runs only from the add_ methods, inside their lock, and only when m_ConnectionPoint is
        /// null. It asks the container for the connection point of the interface identified by g,
        /// caches it, and starts a fresh empty helper list. FindConnectionPoint returns its result
        /// through an out parameter and the fields are assigned only after it returns, so if the
        /// lookup throws, both fields stay null and the next add_ call tries again.
        /// </summary>
        void Init()
        {
            IConnectionPoint pConnectionPoint;
            // FindConnectionPoint takes the interface identifier by ref, so it has to live in a
            // local variable rather than be passed as an expression.
            Guid g = new Guid(0x4932CEF3, 0x2CAA, 0x11D2, 0xA1, 0x65, 0, 0x60, 8, 0x1C, 0x43, 0xD9);

            // The container reports the connection point through pConnectionPoint;
            // m_ConnectionPoint is written only on the next line, after the call has returned
            // normally.
            m_ConnectionPointContainer.FindConnectionPoint(ref g, out pConnectionPoint);
            m_ConnectionPoint = pConnectionPoint;
            // Replacing the list here loses no registrations: Init runs only while
            // m_ConnectionPoint is null, and in the shown code that only holds when the list is
            // null too.
            m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Registers handler for the WhatsThisHelp event by giving it a COM connection of its own.
        /// A new sink helper is advised on the connection point, and the cookie the source returns
        /// is kept beside the handler so remove_WhatsThisHelp can later unadvise exactly that
        /// connection and no other.
        /// </summary>
        public void add_WhatsThisHelp(IActiveBar2Events_WhatsThisHelpEventHandler handler)
        {
            // Locking on the provider makes the null check, Init, Advise and the list append one
            // step, so two threads adding at once cannot both run Init or append to a list that
            // another thread is replacing.
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // True for the first handler of any event, and again after the last handler of all
                // events was removed, because the final remove sets this field back to null.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                // Advise hands the helper to the COM source and yields a cookie naming this one
                // connection. If it throws, the helper never reaches the list, while a connection
                // point that Init obtained just before stays cached for the next attempt.
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_WhatsThisHelpDelegate = handler;
                // The helper is appended only after Advise returned, so every entry in the list
                // carries a cookie from a completed Advise.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Unregisters handler from the WhatsThisHelp event by finding the first sink helper whose
        /// WhatsThisHelp delegate equals it, removing that helper from the list and unadvising its
        /// cookie. A handler that was never added, or a call made before any add, changes nothing.
        /// </summary>
        public void remove_WhatsThisHelp(IActiveBar2Events_WhatsThisHelpEventHandler handler)
        {
            lock (this)
            {
                // The list is null before the first add and after the last remove; in both states
                // no helper exists, so the method does nothing.
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    // The count is read once before the loop; it stays correct because the loop
                    // exits with break immediately after the only RemoveAt it can perform.
                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Delegate Equals compares target object and method, so a separately
                        // created delegate for the same method on the same object matches. Helpers
                        // made by other add_ methods leave this slot null and are skipped by the
                        // null test.
                        if (tempSinkHelper.m_WhatsThisHelpDelegate != null && tempSinkHelper.m_WhatsThisHelpDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // count is the list size before RemoveAt, so 1 means the list is now
                            // empty. Example: with one Click and one WhatsThisHelp handler,
                            // removing WhatsThisHelp sees count 2 and keeps the connection point;
                            // removing Click afterwards sees count 1 and releases it.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                // With this field null again, the next add_ call of any event runs
                                // Init and performs a new lookup on the container.
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            // Only the first match is removed. Adding the same handler twice
                            // creates two helpers with two cookies, so two remove calls are needed
                            // before the source stops calling it.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Stores handler in the helper's CustomizeHelp slot and advises that helper as a separate
        /// connection. Calling it twice with the same handler produces two helpers and two cookies
        /// rather than one.
        /// </summary>
        public void add_CustomizeHelp(IActiveBar2Events_CustomizeHelpEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Covers both the very first add and an add after the list was emptied, since the
                // last remove nulls m_ConnectionPoint and the list together.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                // The cookie is kept on the helper because it is the only value Unadvise accepts;
                // the list itself keeps no other record of the connection.
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_CustomizeHelpDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose CustomizeHelp delegate equals handler. Helpers created
        /// for other events share the list but have a null CustomizeHelp slot, so they never match
        /// here.
        /// </summary>
        public void remove_CustomizeHelp(IActiveBar2Events_CustomizeHelpEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    // The loop runs over the whole shared list, so its cost grows with the number
                    // of handlers registered for all events, not only CustomizeHelp.
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        if (tempSinkHelper.m_CustomizeHelpDelegate != null && tempSinkHelper.m_CustomizeHelpDelegate.Equals(handler))
                        {
                            // RemoveAt uses the current index directly; the index is safe to use
                            // here because the loop ends right after this removal.
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Worked case: a single CustomizeHelp handler and nothing else gives
                            // count 1, so after its removal the connection point is released and
                            // both fields return to null.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the _ToolKeyDown event, which has its own delegate type and its
        /// own helper slot, separate from ToolKeyDown further down.
        /// </summary>
        public void add__ToolKeyDown(IActiveBar2Events__ToolKeyDownEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                // dwCookie starts at 0, but as an out argument it is always overwritten when
                // Advise returns normally.
                int dwCookie = 0;

                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                // The cookie is written to the helper after Advise, so it is set before the helper
                // becomes visible in the list.
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m__ToolKeyDownDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Unregisters the first helper whose _ToolKeyDown delegate equals handler and unadvises
        /// its connection; helpers for ToolKeyDown are not touched even when the handlers look
        /// alike, because they use a different slot.
        /// </summary>
        public void remove__ToolKeyDown(IActiveBar2Events__ToolKeyDownEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // The null test comes first so that Equals is never called on the empty
                        // slot of a helper that belongs to another event.
                        if (tempSinkHelper.m__ToolKeyDownDelegate != null && tempSinkHelper.m__ToolKeyDownDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // When more than one helper existed before this removal, the
                            // connection point stays cached for the remaining ones.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            // Leaving the loop here also keeps index and count from being used
                            // after the list has shrunk.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same scheme for the _ToolKeyUp event: one new helper, one Advise, one cookie and one
        /// list entry per call.
        /// </summary>
        public void add__ToolKeyUp(IActiveBar2Events__ToolKeyUpEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // The lock is already held, so only this thread can run Init at this point.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m__ToolKeyUpDelegate = handler;
                // Each successful add_ call adds exactly one entry, so the list length equals the
                // number of registrations not yet removed.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes one registration of handler from the _ToolKeyUp event; the rest of the list,
        /// including other registrations of the same handler, stays in place.
        /// </summary>
        public void remove__ToolKeyUp(IActiveBar2Events__ToolKeyUpEventHandler handler)
        {
            lock (this)
            {
                // A remove before any add, or after everything was removed, finds the list null
                // and returns without touching the connection point.
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Only the _ToolKeyUp slot is compared, so the same target and method
                        // registered for another event is not affected.
                        if (tempSinkHelper.m__ToolKeyUpDelegate != null && tempSinkHelper.m__ToolKeyUpDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Example: helpers for _ToolKeyUp and Click give count 2 here, so no
                            // release; the connection point is released only when the list held
                            // this one helper.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the Click event. The connection point is shared by every event,
        /// but each handler gets its own Advise call and cookie.
        /// </summary>
        public void add_Click(IActiveBar2Events_ClickEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Init is needed here only when no helper of any event is registered.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                // One Advise per handler means the COM source keeps one connection per registered
                // handler; three Click handlers produce three cookies.
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_ClickDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Finds the first helper whose Click delegate equals handler, detaches it from the list
        /// and unadvises its cookie, releasing the connection point when no helper is left.
        /// </summary>
        public void remove_Click(IActiveBar2Events_ClickEventHandler handler)
        {
            lock (this)
            {
                // The null list is the unconnected state; nothing was advised, so there is nothing
                // to unadvise.
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Equal delegates match even if they are different instances, so removing
                        // with a freshly created delegate for the same method and object works.
                        if (tempSinkHelper.m_ClickDelegate != null && tempSinkHelper.m_ClickDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            // Unadvise receives the cookie that Advise produced for this helper,
                            // so only this handler's connection ends.
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // With count 1 the removed helper was the last of all events, so the
                            // connection point is released on the following lines.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            // If handler was added twice, the second helper stays registered and
                            // still receives events.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the DblClick event with its own sink helper and cookie; the
        /// handler is stored in the helper after Advise returns.
        /// </summary>
        public void add_DblClick(IActiveBar2Events_DblClickEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Checking m_ConnectionPoint rather than the list is enough, because the two are
                // null or non-null together in the shown code.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_DblClickDelegate = handler;
                // The helper joins the list only after both the cookie and the delegate are set on
                // it.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes one DblClick registration of handler; the search stops at the first match,
        /// scanning from index 0 of the shared list.
        /// </summary>
        public void remove_DblClick(IActiveBar2Events_DblClickEventHandler handler)
        {
            lock (this)
            {
                // Without any helper registered, remove is a no-op rather than an error.
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Helpers from other events leave this slot null; the test skips them
                        // before Equals is called.
                        if (tempSinkHelper.m_DblClickDelegate != null && tempSinkHelper.m_DblClickDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // count equals the list size before RemoveAt; for example 3 means two
                            // helpers remain and the connection point is kept.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            // Stops after one removal; further equal DblClick registrations need
                            // further calls.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the CustomizeToolClick event; like every add_ method it never
        /// checks for an existing registration of the same handler.
        /// </summary>
        public void add_CustomizeToolClick(IActiveBar2Events_CustomizeToolClickEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Init both caches the connection point and creates the list, so the Add call
                // below always has a list to append to.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                // Advise is called while the lock is held, so the cookie is stored on the helper
                // before another add or remove on this provider can run.
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_CustomizeToolClickDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Unregisters the first helper whose CustomizeToolClick delegate equals handler and ends
        /// its connection with Unadvise.
        /// </summary>
        public void remove_CustomizeToolClick(IActiveBar2Events_CustomizeToolClickEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    // index walks the list from 0 to count-1; after a match the loop is left at
                    // once, so the shorter list is never indexed with the old count.
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // A handler never registered for CustomizeToolClick never matches, and the
                        // loop runs to the end without changes.
                        if (tempSinkHelper.m_CustomizeToolClickDelegate != null && tempSinkHelper.m_CustomizeToolClickDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // When this was the only helper, releasing the connection point means
                            // a later add must look it up again through Init.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the _ToolKeyPress event, separate from ToolKeyPress, which has its
        /// own delegate type and helper slot.
        /// </summary>
        public void add__ToolKeyPress(IActiveBar2Events__ToolKeyPressEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // After a full removal of all handlers the field is null again, so re-adding works
                // without creating a new provider.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m__ToolKeyPressDelegate = handler;
                // The list entry is what lets remove__ToolKeyPress find the cookie later; a helper
                // advised but not listed could not be unadvised by this class.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose _ToolKeyPress delegate equals handler, unadvises its
        /// cookie and, if the list becomes empty, releases the connection point.
        /// </summary>
        public void remove__ToolKeyPress(IActiveBar2Events__ToolKeyPressEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // The comparison uses Equals on the stored delegate with handler as the
                        // argument, so a null handler never matches any helper.
                        if (tempSinkHelper.m__ToolKeyPressDelegate != null && tempSinkHelper.m__ToolKeyPressDelegate.Equals(handler))
                        {
                            // The helper is removed from the list before Unadvise, within the same
                            // lock, so no other add or remove call on this provider sees the list
                            // in between.
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Worked case: count 1 here means exactly one helper existed, which is
                            // this one, so the list is now empty and the connection point can go.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the _ToolComboClose event, separate from ToolComboClose further
        /// down.
        /// </summary>
        public void add__ToolComboClose(IActiveBar2Events__ToolComboCloseEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Under the lock, so at most one thread can find the field null and run Init.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                // Exactly one delegate slot is filled per helper; the other slots stay null, which
                // is what lets the remove methods tell the events apart.
                sinkHelper.m__ToolComboCloseDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Unregisters the first helper whose _ToolComboClose delegate equals handler.
        /// </summary>
        public void remove__ToolComboClose(IActiveBar2Events__ToolComboCloseEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    // The count is needed after the loop body has removed an element, to know
                    // whether the list became empty.
                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Matching by delegate equality means a handler registered once can be
                        // removed with any equal delegate, not only the same instance.
                        if (tempSinkHelper.m__ToolComboCloseDelegate != null && tempSinkHelper.m__ToolComboCloseDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Only the emptied-list case releases the COM connection point; any
                            // remaining helper keeps it alive.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            // One call undoes one add; a second identical registration still
                            // receives _ToolComboClose events.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the ToolKeyDown event with a dedicated sink helper advised on the
        /// shared connection point.
        /// </summary>
        public void add_ToolKeyDown(IActiveBar2Events_ToolKeyDownEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Init runs at most once per connected period, and every add_ method relies on it
                // to create the list before Add.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                // The out cookie from Advise is unique to this helper's connection and is the only
                // way to cancel it.
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_ToolKeyDownDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes one ToolKeyDown registration equal to handler and unadvises it; helpers for
        /// _ToolKeyDown are a different slot and are left alone.
        /// </summary>
        public void remove_ToolKeyDown(IActiveBar2Events_ToolKeyDownEventHandler handler)
        {
            lock (this)
            {
                // A null list means no connection point is held, so the method returns without any
                // COM calls.
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Both operands of the test are needed: the null check filters helpers for
                        // other events, Equals picks the one registered for this handler.
                        if (tempSinkHelper.m_ToolKeyDownDelegate != null && tempSinkHelper.m_ToolKeyDownDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // When count was 1, this removal emptied the list, so the connection
                            // point held since Init is now released.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            // The break also prevents comparing against the element that shifted
                            // into this index after RemoveAt.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the ToolKeyUp event; one call means one new helper, one cookie and
        /// one list entry.
        /// </summary>
        public void add_ToolKeyUp(IActiveBar2Events_ToolKeyUpEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Needed when no handler of any event is currently registered.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_ToolKeyUpDelegate = handler;
                // The list order is the order of the add_ calls, and remove methods search it from
                // the oldest entry forward.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the oldest ToolKeyUp registration equal to handler, since the list keeps add
        /// order and the scan starts at index 0.
        /// </summary>
        public void remove_ToolKeyUp(IActiveBar2Events_ToolKeyUpEventHandler handler)
        {
            lock (this)
            {
                // Removing from an empty provider is allowed and silent.
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // A helper set up by add_ToolKeyUp matches here only when its stored
                        // delegate equals handler.
                        if (tempSinkHelper.m_ToolKeyUpDelegate != null && tempSinkHelper.m_ToolKeyUpDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Example: two ToolKeyUp registrations of the same handler give count
                            // 2 on the first remove, keeping the connection point, and count 1 on
                            // the second, releasing it.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the ToolKeyPress event; the helper and its connection live until a
        /// matching remove_ToolKeyPress call.
        /// </summary>
        public void add_ToolKeyPress(IActiveBar2Events_ToolKeyPressEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // A fresh lookup is done whenever the previous connection point was released by
                // removing the last helper.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                // Advise is called before the delegate is stored, so the helper is already
                // connected when its ToolKeyPress slot is filled on the next lines.
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_ToolKeyPressDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose ToolKeyPress delegate equals handler and ends its COM
        /// connection.
        /// </summary>
        public void remove_ToolKeyPress(IActiveBar2Events_ToolKeyPressEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    // Read before the loop starts; removals by other threads cannot change it
                    // meanwhile because they need the same lock.
                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // A ToolKeyPress handler registered twice matches on its first helper
                        // here; the second stays for a later call.
                        if (tempSinkHelper.m_ToolKeyPressDelegate != null && tempSinkHelper.m_ToolKeyPressDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // The released connection point is not reused; the field is cleared
                            // and Init fetches a new reference on the next add.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the ToolComboClose event, separate from _ToolComboClose above.
        /// </summary>
        public void add_ToolComboClose(IActiveBar2Events_ToolComboCloseEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Init caches the connection point for all events, so only the first add after an
                // empty state pays for the lookup.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_ToolComboCloseDelegate = handler;
                // The entry keeps the helper reachable from this provider for as long as its COM
                // connection exists.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Unregisters the first helper whose ToolComboClose delegate equals handler and unadvises
        /// its cookie.
        /// </summary>
        public void remove_ToolComboClose(IActiveBar2Events_ToolComboCloseEventHandler handler)
        {
            lock (this)
            {
                // Null list: no handler of any event is registered, so there is no matching
                // helper.
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Helpers for _ToolComboClose use another slot and never match here.
                        if (tempSinkHelper.m_ToolComboCloseDelegate != null && tempSinkHelper.m_ToolComboCloseDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // The connection point is released only when this removal leaves the
                            // list empty; otherwise it stays cached for the other helpers.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the QueryUnload event, using the same one-helper-per-handler
        /// scheme as every add_ method.
        /// </summary>
        public void add_QueryUnload(IActiveBar2Events_QueryUnloadEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Run under the lock, so the list Init creates is the one the Add below appends
                // to.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                // The cookie is needed later because Unadvise identifies the connection by cookie,
                // not by the helper object.
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_QueryUnloadDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes one QueryUnload registration equal to handler; if none exists, the list and the
        /// connection point stay as they were.
        /// </summary>
        public void remove_QueryUnload(IActiveBar2Events_QueryUnloadEventHandler handler)
        {
            lock (this)
            {
                // Skips everything when nothing is registered.
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Equality is by target and method, so passing the same method group again
                        // is enough to match.
                        if (tempSinkHelper.m_QueryUnloadDelegate != null && tempSinkHelper.m_QueryUnloadDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Worked case: if QueryUnload was the only event with a handler and
                            // this is its only registration, count is 1 and the connection point
                            // is released.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the ToolClick event with its own sink helper and cookie.
        /// </summary>
        public void add_ToolClick(IActiveBar2Events_ToolClickEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // True before the first add and after the last remove; otherwise the cached
                // connection point is reused.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_ToolClickDelegate = handler;
                // Appending under the lock keeps the list and the set of advised cookies in step
                // with each other.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Finds the first helper whose ToolClick delegate equals handler, removes it and unadvises
        /// its cookie.
        /// </summary>
        public void remove_ToolClick(IActiveBar2Events_ToolClickEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    // The loop can end without a match; then nothing is removed and no COM call is
                    // made.
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Click and ToolClick use different slots, so removing a Click handler
                        // never removes a ToolClick one.
                        if (tempSinkHelper.m_ToolClickDelegate != null && tempSinkHelper.m_ToolClickDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // count was taken before the removal, so 1 here means this was the
                            // last helper of all events.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the Reset event; the connection point is looked up only if none is
        /// cached.
        /// </summary>
        public void add_Reset(IActiveBar2Events_ResetEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Ensures both the connection point and the list exist before Advise and Add.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_ResetDelegate = handler;
                // The helper is listed only after Advise succeeded, so a failed Advise leaves no
                // entry to unadvise later.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose Reset delegate equals handler.
        /// </summary>
        public void remove_Reset(IActiveBar2Events_ResetEventHandler handler)
        {
            lock (this)
            {
                // Returns at once when no helpers exist.
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Only the Reset slot is tested, so a helper whose handler matches but
                        // sits in another event's slot is skipped.
                        if (tempSinkHelper.m_ResetDelegate != null && tempSinkHelper.m_ResetDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // With count above 1 the list still holds helpers after this removal,
                            // so the connection point is kept.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the NewToolbar event by advising a new helper and recording its
        /// cookie.
        /// </summary>
        public void add_NewToolbar(IActiveBar2Events_NewToolbarEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // The field serves as the connected flag; null means Init has to run before
                // Advise.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_NewToolbarDelegate = handler;
                // Each successful call increases the list length by exactly one.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes one NewToolbar registration equal to handler and unadvises it; unmatched calls
        /// change nothing.
        /// </summary>
        public void remove_NewToolbar(IActiveBar2Events_NewToolbarEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // A handler registered for NewToolbar matches only through this slot,
                        // regardless of other slots on other helpers.
                        if (tempSinkHelper.m_NewToolbarDelegate != null && tempSinkHelper.m_NewToolbarDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Example: list of four helpers gives count 4, so after removal three
                            // remain and the connection point is not released.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            // The first match ends the search; later equal NewToolbar
                            // registrations remain.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the ComboDrop event; repeated calls with the same handler add
        /// repeated connections.
        /// </summary>
        public void add_ComboDrop(IActiveBar2Events_ComboDropEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // The same check guards every add_ method, so the first handler of any event
                // initializes the shared state.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_ComboDropDelegate = handler;
                // The helper stays in the list until a remove call for the ComboDrop event with an
                // equal handler takes it out.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose ComboDrop delegate equals handler and ends that
        /// connection.
        /// </summary>
        public void remove_ComboDrop(IActiveBar2Events_ComboDropEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    // Used once after a match, to decide whether the list has just become empty.
                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Delegates of the same type with the same target and method compare
                        // equal, which is how an equal handler is recognised.
                        if (tempSinkHelper.m_ComboDropDelegate != null && tempSinkHelper.m_ComboDropDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Releasing the connection point only when the list empties keeps it
                            // alive while any helper still uses it.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the ComboSelChange event with a dedicated helper and cookie.
        /// </summary>
        public void add_ComboSelChange(IActiveBar2Events_ComboSelChangeEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Init is the only place that sets a non-null connection point or creates the
                // list.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                // The helper object itself is passed to Advise as the sink, and the source
                // identifies the connection by the returned cookie.
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_ComboSelChangeDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Unregisters the first helper whose ComboSelChange delegate equals handler.
        /// </summary>
        public void remove_ComboSelChange(IActiveBar2Events_ComboSelChangeEventHandler handler)
        {
            lock (this)
            {
                // Without a list there is no helper to compare, so the call does nothing.
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // A null handler argument never matches, because Equals on a delegate
                        // returns false for null.
                        if (tempSinkHelper.m_ComboSelChangeDelegate != null && tempSinkHelper.m_ComboSelChangeDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Worked case: one ComboSelChange helper plus one ComboDrop helper
                            // give count 2, so removing either one keeps the connection point.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the TextChange event; its connection lasts until the matching
        /// remove call.
        /// </summary>
        public void add_TextChange(IActiveBar2Events_TextChangeEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // After the last handler of all events was removed, this triggers a new lookup.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_TextChangeDelegate = handler;
                // The list is the provider's only record of the helper and its cookie.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes one TextChange registration equal to handler, unadvises it and releases the
        /// connection point if nothing is left.
        /// </summary>
        public void remove_TextChange(IActiveBar2Events_TextChangeEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    // The snapshot is safe because the only mutation inside the loop is followed
                    // by break.
                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Helpers registered for other events carry null here and fall through to
                        // the next index.
                        if (tempSinkHelper.m_TextChangeDelegate != null && tempSinkHelper.m_TextChangeDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // count 1 means the list held just this helper, so no other handler is
                            // still using the connection point.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the BandOpen event with its own sink helper.
        /// </summary>
        public void add_BandOpen(IActiveBar2Events_BandOpenEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Shared by all add_ methods: whichever event is added first after an empty state
                // runs Init.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                // One connection per handler, so the source delivers BandOpen to each registered
                // handler through its own helper.
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_BandOpenDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose BandOpen delegate equals handler.
        /// </summary>
        public void remove_BandOpen(IActiveBar2Events_BandOpenEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Matching on the BandOpen slot alone keeps BandClose and other band
                        // events untouched.
                        if (tempSinkHelper.m_BandOpenDelegate != null && tempSinkHelper.m_BandOpenDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Only the last removal releases the connection point; earlier
                            // removals just shrink the list.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the BandClose event; the cookie from Advise is stored on the
        /// helper for later removal.
        /// </summary>
        public void add_BandClose(IActiveBar2Events_BandCloseEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Init runs here only when no helper of any event remains.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_BandCloseDelegate = handler;
                // List order follows the order of the add_ calls, which is the order remove
                // methods search in.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Unregisters the first helper whose BandClose delegate equals handler and unadvises it.
        /// </summary>
        public void remove_BandClose(IActiveBar2Events_BandCloseEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    // Count taken before the loop, as in every remove method, and used only after
                    // a match.
                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // The test is false for every helper whose BandClose slot is null, which
                        // covers all helpers added for other events.
                        if (tempSinkHelper.m_BandCloseDelegate != null && tempSinkHelper.m_BandCloseDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Example: a list of one BandClose helper gives count 1, so the
                            // connection point is released and both fields are cleared.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the ToolDblClick event, distinct from DblClick, which has its own
        /// slot.
        /// </summary>
        public void add_ToolDblClick(IActiveBar2Events_ToolDblClickEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Checking before Advise ensures Advise is never called on a null connection point
                // by this method.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_ToolDblClickDelegate = handler;
                // Added after Advise, so a failing Advise leaves the list untouched.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose ToolDblClick delegate equals handler; DblClick
        /// registrations are not affected.
        /// </summary>
        public void remove_ToolDblClick(IActiveBar2Events_ToolDblClickEventHandler handler)
        {
            lock (this)
            {
                // An unconnected provider has nothing to remove.
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Different events never share a slot, so a match here always belongs to
                        // add_ToolDblClick.
                        if (tempSinkHelper.m_ToolDblClickDelegate != null && tempSinkHelper.m_ToolDblClickDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // count 1: this helper was the only one left, so the connection point
                            // goes with it.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the BandMove event with a dedicated helper and cookie.
        /// </summary>
        public void add_BandMove(IActiveBar2Events_BandMoveEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Relies on the rule that the field is null only while no helper is registered.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_BandMoveDelegate = handler;
                // One entry per successful add, kept until the matching remove.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes one BandMove registration equal to handler and ends its COM connection.
        /// </summary>
        public void remove_BandMove(IActiveBar2Events_BandMoveEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Equals compares target and method, so two handlers on different objects
                        // with the same method do not match each other.
                        if (tempSinkHelper.m_BandMoveDelegate != null && tempSinkHelper.m_BandMoveDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Worked case: after two BandMove adds and one BandResize add, the
                            // first BandMove removal sees count 3 and keeps the connection point.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            // A second equal BandMove registration stays in the list after this
                            // call.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the BandResize event; like the other add_ methods it returns
        /// nothing and reports failure only by exception.
        /// </summary>
        public void add_BandResize(IActiveBar2Events_BandResizeEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // The first handler after an empty state pays for the container lookup.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_BandResizeDelegate = handler;
                // The list entry ties the handler to the cookie that ends its connection.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose BandResize delegate equals handler.
        /// </summary>
        public void remove_BandResize(IActiveBar2Events_BandResizeEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    // Read once; no other thread can change the list during the loop because every
                    // mutation takes the same lock.
                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Skips helpers with a null BandResize slot, which includes every helper
                        // added for another event.
                        if (tempSinkHelper.m_BandResizeDelegate != null && tempSinkHelper.m_BandResizeDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // When other helpers remain, the cached connection point stays in use
                            // for them.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the Error event with its own sink helper advised on the connection
        /// point.
        /// </summary>
        public void add_Error(IActiveBar2Events_ErrorEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Runs Init on the first add after an empty state, including after every handler
                // was removed.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                // The returned cookie is kept so that remove_Error can end just this connection.
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_ErrorDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes one Error registration equal to handler and unadvises its cookie.
        /// </summary>
        public void remove_Error(IActiveBar2Events_ErrorEventHandler handler)
        {
            lock (this)
            {
                // Nothing registered: the method returns without COM calls.
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Only helpers from add_Error have this slot set, so no other event's
                        // registration can be removed here.
                        if (tempSinkHelper.m_ErrorDelegate != null && tempSinkHelper.m_ErrorDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // The connection point is released only when no helper of any event
                            // remains after this removal.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the DataReady event; each call adds one helper and one connection.
        /// </summary>
        public void add_DataReady(IActiveBar2Events_DataReadyEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Init is skipped whenever any helper is still registered.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_DataReadyDelegate = handler;
                // After this the helper is findable by remove_DataReady through its DataReady
                // slot.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose DataReady delegate equals handler.
        /// </summary>
        public void remove_DataReady(IActiveBar2Events_DataReadyEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // An equal delegate matches even when it is a different instance from the
                        // one passed to add_DataReady.
                        if (tempSinkHelper.m_DataReadyDelegate != null && tempSinkHelper.m_DataReadyDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Example: count 2 with one DataReady and one Error helper keeps the
                            // connection point; the following removal of the other with count 1
                            // releases it.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the MouseEnter event with a dedicated helper and cookie.
        /// </summary>
        public void add_MouseEnter(IActiveBar2Events_MouseEnterEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // The null test and Init sit inside the lock, so no second thread can run Init at
                // the same time.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_MouseEnterDelegate = handler;
                // The list grows by one; repeated identical adds are not merged.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose MouseEnter delegate equals handler, unadvises it, and
        /// releases the connection point if the list empties.
        /// </summary>
        public void remove_MouseEnter(IActiveBar2Events_MouseEnterEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // MouseEnter and MouseExit use separate slots, so removing from one never
                        // affects the other.
                        if (tempSinkHelper.m_MouseEnterDelegate != null && tempSinkHelper.m_MouseEnterDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // count 1: this was the sole helper, so the release below empties the
                            // provider.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the MouseExit event, using the same steps as every other add_
        /// method.
        /// </summary>
        public void add_MouseExit(IActiveBar2Events_MouseExitEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Init is needed only when the connection point is not cached.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_MouseExitDelegate = handler;
                // Appended under the lock, so the matching remove sees the helper as soon as this
                // call returns.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes one MouseExit registration equal to handler.
        /// </summary>
        public void remove_MouseExit(IActiveBar2Events_MouseExitEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    // Taken before any removal, so it tells whether this helper was the last one.
                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // The null check keeps Equals from being called on an empty slot.
                        if (tempSinkHelper.m_MouseExitDelegate != null && tempSinkHelper.m_MouseExitDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Worked case: three helpers give count 3, so after removal two remain
                            // and the connection point stays.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the MenuItemEnter event with a new helper and cookie.
        /// </summary>
        public void add_MenuItemEnter(IActiveBar2Events_MenuItemEnterEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Shared guard: the first add of any event after an empty state performs the
                // lookup.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_MenuItemEnterDelegate = handler;
                // The helper remains in the list, and its connection open, until
                // remove_MenuItemEnter removes it.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose MenuItemEnter delegate equals handler.
        /// </summary>
        public void remove_MenuItemEnter(IActiveBar2Events_MenuItemEnterEventHandler handler)
        {
            lock (this)
            {
                // Empty provider: no helper, no work.
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Compares only the MenuItemEnter slot; MenuItemExit helpers are skipped.
                        if (tempSinkHelper.m_MenuItemEnterDelegate != null && tempSinkHelper.m_MenuItemEnterDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // The connection point is released only on the removal that empties
                            // the list.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the MenuItemExit event; one more helper and one more cookie per
        /// call.
        /// </summary>
        public void add_MenuItemExit(IActiveBar2Events_MenuItemExitEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // A released connection point is looked up again here rather than reused.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_MenuItemExitDelegate = handler;
                // Each entry is one advised connection, so the list length equals the number of
                // open connections made by this provider.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes one MenuItemExit registration equal to handler and unadvises it.
        /// </summary>
        public void remove_MenuItemExit(IActiveBar2Events_MenuItemExitEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // A handler registered for MenuItemEnter does not match here even if it is
                        // the same method.
                        if (tempSinkHelper.m_MenuItemExitDelegate != null && tempSinkHelper.m_MenuItemExitDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Example: with a MenuItemEnter and a MenuItemExit handler, removing
                            // MenuItemExit sees count 2 and keeps the connection point.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the KeyDown event, separate from ToolKeyDown and _ToolKeyDown,
        /// which have their own slots.
        /// </summary>
        public void add_KeyDown(IActiveBar2Events_KeyDownEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Guards Advise against a null connection point when nothing is registered yet.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_KeyDownDelegate = handler;
                // The list entry is what allows remove_KeyDown to find the cookie.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose KeyDown delegate equals handler.
        /// </summary>
        public void remove_KeyDown(IActiveBar2Events_KeyDownEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // The three key-down events use three different slots, so only add_KeyDown
                        // registrations can match here.
                        if (tempSinkHelper.m_KeyDownDelegate != null && tempSinkHelper.m_KeyDownDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // count 1 means the list is empty after RemoveAt, so the connection
                            // point is released.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            // Only one KeyDown registration is removed per call.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the KeyUp event with its own sink helper.
        /// </summary>
        public void add_KeyUp(IActiveBar2Events_KeyUpEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Init runs here only when no helper is registered for any event.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_KeyUpDelegate = handler;
                // One entry per successful call, removed only by remove_KeyUp with an equal
                // handler.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes one KeyUp registration equal to handler and ends its connection.
        /// </summary>
        public void remove_KeyUp(IActiveBar2Events_KeyUpEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Helpers for ToolKeyUp and _ToolKeyUp have this slot null and are
                        // skipped.
                        if (tempSinkHelper.m_KeyUpDelegate != null && tempSinkHelper.m_KeyUpDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // The connection point is kept while any other helper remains in the
                            // list.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the ChildBandChange event with a dedicated helper and cookie.
        /// </summary>
        public void add_ChildBandChange(IActiveBar2Events_ChildBandChangeEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // After the last removal this is null again, so a new lookup is made before
                // Advise.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_ChildBandChangeDelegate = handler;
                // Appending after Advise keeps every list entry paired with a cookie from a
                // completed Advise.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose ChildBandChange delegate equals handler.
        /// </summary>
        public void remove_ChildBandChange(IActiveBar2Events_ChildBandChangeEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Matches by delegate equality, so the same method on the same target is
                        // enough.
                        if (tempSinkHelper.m_ChildBandChangeDelegate != null && tempSinkHelper.m_ChildBandChangeDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Worked case: if this ChildBandChange helper was the only one, count
                            // is 1 and the connection point is released and cleared.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the CustomizeBegin event; each call creates a separate connection.
        /// </summary>
        public void add_CustomizeBegin(IActiveBar2Events_CustomizeBeginEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Checked under the lock, together with the Advise and Add below.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_CustomizeBeginDelegate = handler;
                // The helper is now reachable for remove_CustomizeBegin through its CustomizeBegin
                // slot.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes one CustomizeBegin registration equal to handler and unadvises it.
        /// </summary>
        public void remove_CustomizeBegin(IActiveBar2Events_CustomizeBeginEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Only the CustomizeBegin slot is compared; CustomizeEnd, CustomizeHelp
                        // and CustomizeToolClick helpers are skipped.
                        if (tempSinkHelper.m_CustomizeBeginDelegate != null && tempSinkHelper.m_CustomizeBeginDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Releasing happens only when this removal leaves no helper at all.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the FileDrop event with a dedicated helper and cookie.
        /// </summary>
        public void add_FileDrop(IActiveBar2Events_FileDropEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Init is needed only when no connection point is cached.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_FileDropDelegate = handler;
                // The list grows by one and stays in add order.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose FileDrop delegate equals handler.
        /// </summary>
        public void remove_FileDrop(IActiveBar2Events_FileDropEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // A null handler never matches, so remove_FileDrop with null leaves the
                        // list unchanged.
                        if (tempSinkHelper.m_FileDropDelegate != null && tempSinkHelper.m_FileDropDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Example: count 1 with a single FileDrop helper releases the
                            // connection point; count 2 would keep it for the other helper.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the CustomizeEnd event using the same one-connection-per-handler
        /// steps.
        /// </summary>
        public void add_CustomizeEnd(IActiveBar2Events_CustomizeEndEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // The lookup is repeated after the connection point was released by the last
                // removal.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_CustomizeEndDelegate = handler;
                // Entry kept until remove_CustomizeEnd takes it out with an equal handler.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes one CustomizeEnd registration equal to handler and ends its connection.
        /// </summary>
        public void remove_CustomizeEnd(IActiveBar2Events_CustomizeEndEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Skips helpers whose CustomizeEnd slot is null, which includes every
                        // helper added for another event.
                        if (tempSinkHelper.m_CustomizeEndDelegate != null && tempSinkHelper.m_CustomizeEndDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // count 1 means no helper remains after this removal, so the
                            // connection point is released.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the MouseDown event with its own sink helper and cookie.
        /// </summary>
        public void add_MouseDown(IActiveBar2Events_MouseDownEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // The first add after an empty state performs the lookup; later ones reuse the
                // cached connection point.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_MouseDownDelegate = handler;
                // Each registration is a separate entry, so adding the same MouseDown handler
                // twice leaves two entries.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose MouseDown delegate equals handler.
        /// </summary>
        public void remove_MouseDown(IActiveBar2Events_MouseDownEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // MouseDown, MouseMove and MouseUp use separate slots, so only
                        // add_MouseDown registrations match.
                        if (tempSinkHelper.m_MouseDownDelegate != null && tempSinkHelper.m_MouseDownDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Worked case: with MouseDown and MouseUp handlers registered,
                            // removing MouseDown sees count 2 and keeps the connection point.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            // Stops after the first match; any further equal MouseDown
                            // registration remains.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the MouseMove event with a dedicated helper.
        /// </summary>
        public void add_MouseMove(IActiveBar2Events_MouseMoveEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Ensures the connection point and list exist before Advise and Add.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_MouseMoveDelegate = handler;
                // The helper stays listed, and its connection open, until a matching
                // remove_MouseMove call.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes one MouseMove registration equal to handler and unadvises its cookie.
        /// </summary>
        public void remove_MouseMove(IActiveBar2Events_MouseMoveEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Equal delegates match regardless of instance, so the handler need not be
                        // the exact object that was added.
                        if (tempSinkHelper.m_MouseMoveDelegate != null && tempSinkHelper.m_MouseMoveDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // The connection point is released only when this helper was the last
                            // of all events.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the MouseUp event; one helper, one cookie, one list entry per
        /// call.
        /// </summary>
        public void add_MouseUp(IActiveBar2Events_MouseUpEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Init runs here only when the provider holds no helper.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_MouseUpDelegate = handler;
                // The list entry links the handler to the cookie needed for Unadvise.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose MouseUp delegate equals handler.
        /// </summary>
        public void remove_MouseUp(IActiveBar2Events_MouseUpEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // The null check filters out helpers registered for other events before
                        // Equals runs.
                        if (tempSinkHelper.m_MouseUpDelegate != null && tempSinkHelper.m_MouseUpDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // count 1: the list held only this helper, so it is empty now and the
                            // connection point is released.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the Resize event, separate from BandResize, which has its own
        /// slot.
        /// </summary>
        public void add_Resize(IActiveBar2Events_ResizeEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Same guard as every add_ method: a null connection point means Init must run
                // first.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_ResizeDelegate = handler;
                // Appended after Advise, so the list holds only helpers whose Advise returned
                // normally.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes one Resize registration equal to handler; BandResize registrations are
        /// untouched.
        /// </summary>
        public void remove_Resize(IActiveBar2Events_ResizeEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Only the Resize slot is compared, so helpers for other events never
                        // match.
                        if (tempSinkHelper.m_ResizeDelegate != null && tempSinkHelper.m_ResizeDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Example: one Resize and one BandResize helper give count 2, so
                            // removing the Resize helper keeps the connection point.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the BandDock event with a dedicated helper and cookie.
        /// </summary>
        public void add_BandDock(IActiveBar2Events_BandDockEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Init is needed when no helper of any event is registered.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_BandDockDelegate = handler;
                // The entry remains until remove_BandDock removes it with an equal handler.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose BandDock delegate equals handler.
        /// </summary>
        public void remove_BandDock(IActiveBar2Events_BandDockEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // BandDock and BandUndock use different slots, so they never match each
                        // other's handlers here.
                        if (tempSinkHelper.m_BandDockDelegate != null && tempSinkHelper.m_BandDockDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // The connection point is released only after the last helper of all
                            // events is removed.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the BandUndock event using the same steps as the other add_
        /// methods.
        /// </summary>
        public void add_BandUndock(IActiveBar2Events_BandUndockEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // After a full removal the connection point is fetched again from the container
                // kept since construction.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_BandUndockDelegate = handler;
                // One more entry, kept in add order.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes one BandUndock registration equal to handler and unadvises it.
        /// </summary>
        public void remove_BandUndock(IActiveBar2Events_BandUndockEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Helpers added for other events leave this slot null and are skipped.
                        if (tempSinkHelper.m_BandUndockDelegate != null && tempSinkHelper.m_BandUndockDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Worked case: a single BandUndock helper gives count 1, so the
                            // connection point is released and both fields go back to null.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the ToolReset event, separate from Reset, which has its own slot.
        /// </summary>
        public void add_ToolReset(IActiveBar2Events_ToolResetEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // Init runs here only when the provider has no registrations left.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_ToolResetDelegate = handler;
                // The helper can now be found by remove_ToolReset through its ToolReset slot.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose ToolReset delegate equals handler; Reset registrations
        /// are not affected.
        /// </summary>
        public void remove_ToolReset(IActiveBar2Events_ToolResetEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // Compares only the ToolReset slot, so an equal handler registered for
                        // Reset does not match.
                        if (tempSinkHelper.m_ToolResetDelegate != null && tempSinkHelper.m_ToolResetDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // count above 1 keeps the connection point for the remaining helpers.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the ToolGotFocus event with a dedicated helper and cookie.
        /// </summary>
        public void add_ToolGotFocus(IActiveBar2Events_ToolGotFocusEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // The lookup happens here only when the previous connection point was released or
                // never obtained.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_ToolGotFocusDelegate = handler;
                // Each registration adds one entry; removal takes out one per call.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes one ToolGotFocus registration equal to handler and ends its connection.
        /// </summary>
        public void remove_ToolGotFocus(IActiveBar2Events_ToolGotFocusEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // ToolGotFocus and ToolLostFocus use separate slots, so only
                        // add_ToolGotFocus registrations match.
                        if (tempSinkHelper.m_ToolGotFocusDelegate != null && tempSinkHelper.m_ToolGotFocusDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // Example: with ToolGotFocus and ToolLostFocus handlers, removing one
                            // sees count 2 and keeps the connection point; removing the other then
                            // sees count 1 and releases it.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Registers handler for the ToolLostFocus event; its connection lasts until
        /// remove_ToolLostFocus is called with an equal handler.
        /// </summary>
        public void add_ToolLostFocus(IActiveBar2Events_ToolLostFocusEventHandler handler)
        {
            lock (this)
            {
                IActiveBar2Events_SinkHelper sinkHelper;
                int dwCookie = 0;

                // As in every add_ method, a null connection point is the cue to run Init.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                sinkHelper = new IActiveBar2Events_SinkHelper();
                m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
                sinkHelper.m_dwCookie = dwCookie;
                sinkHelper.m_ToolLostFocusDelegate = handler;
                // The list now holds this helper alongside helpers for any other events.
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Removes the first helper whose ToolLostFocus delegate equals handler, unadvises it, and
        /// releases the connection point if the list becomes empty.
        /// </summary>
        public void remove_ToolLostFocus(IActiveBar2Events_ToolLostFocusEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int index;
                    int count;

                    count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++)
                    {
                        IActiveBar2Events_SinkHelper tempSinkHelper;

                        tempSinkHelper = (IActiveBar2Events_SinkHelper)m_aEventSinkHelpers[index];
                        // The null test skips helpers registered for other events before Equals is
                        // called.
                        if (tempSinkHelper.m_ToolLostFocusDelegate != null && tempSinkHelper.m_ToolLostFocusDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tempSinkHelper.m_dwCookie);
                            // count 1 means this was the final helper, so the connection point is
                            // released and the provider returns to its unconnected state.
                            if (count == 1)
                            {
                                // There are no more event sinks. Release the connection
                                // point, since we only want to hold onto it if someone
                                // is listening.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // Null this out just to make sure we create create a new ArrayList
                                // in the future if needed.
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Stores only the container, cast to IConnectionPointContainer; an object that does not
        /// support that interface makes the cast throw InvalidCastException. No connection point is
        /// looked up here, so a provider nobody subscribes to makes no further COM calls.
        /// </summary>
        public IActiveBar2Events_EventProvider(Object ConnectionPointContainer)
        {
            m_ConnectionPointContainer = (IConnectionPointContainer)ConnectionPointContainer;
        }

        /// <summary>
        /// Runs Finalize at once and then calls GC.SuppressFinalize, so the runtime does not queue
        /// this object for finalization afterwards; the order puts the cleanup before the finalizer
        /// is turned off.
        /// </summary>
        public void Dispose()
        {
            Finalize();
            GC.SuppressFinalize(this);
        }
    }
}
