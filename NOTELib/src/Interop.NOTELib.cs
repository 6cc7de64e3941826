/*
 * Connects .NET event handlers to the connection-point events of a COM object, and declares the
 * enumerations of option codes used with it. The provider holds the object as an
 * IConnectionPointContainer; when the first handler is added, Init looks up the connection point
 * for one fixed event interface and creates the list of sink helpers. Each add_ method creates a
 * new _DNoteEvents_SinkHelper, calls Advise to get a cookie, stores the cookie and the handler in
 * the helper, and keeps the helper in the list. Each remove_ method finds the first helper holding
 * an equal handler for its event and Unadvises that cookie; when that was the last helper, it
 * releases the connection point and clears the state, so the next add starts over. Every add and
 * remove locks on the provider instance, so all of them share one lock over the list and the
 * connection point.
 */
namespace NOTELib
{
	internal sealed partial class _DNoteEvents_EventProvider: global::NOTELib._DNoteEvents_Event, System.IDisposable
	{
		/// <summary>
		/// Only stores the container; no COM call is made until the first handler is added. The
		/// cast throws InvalidCastException at once if the object does not implement
		/// IConnectionPointContainer.
		/// </summary>
		public _DNoteEvents_EventProvider(object container)
		{
			// Kept for the provider's whole life, because Init asks it again for the connection
			// point each time the provider reconnects after its last handler was removed.
			this.m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)container;
		}
		
		/// <summary>
		/// Lazy setup, called only from the add_ methods while the lock is held and only when
		/// m_ConnectionPoint is null. After it returns, the connection point and the helper list
		/// are set together. If the lookup throws, both fields stay as they were, so the next add
		/// tries Init again.
		/// </summary>
		private void Init()
		{
			// The Guid(byte[]) constructor needs exactly 16 bytes. These give the ID of the event
			// interface whose connection point is wanted.
			System.Guid eventsGuid = new System.Guid(new byte[]{165, 121, 225, 171, 130, 227, 210, 17, 148, 43, 0, 0, 232, 119, 112, 163});
			global::System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
			// The container returns the connection point for that interface ID through the out
			// parameter. Its signature takes the ID by ref, which is why a local copy is used.
			this.m_ConnectionPointContainer.FindConnectionPoint(ref eventsGuid, out connectionPoint);
			this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint)connectionPoint;
			// A fresh empty list on every Init, so no helpers from an earlier connection are
			// carried over.
			this.m_aEventSinkHelpers = new System.Collections.ArrayList();
		}
		
		/// <summary>
		/// Subscribes one KeyDown handler by giving it its own sink helper and its own Advise
		/// connection. Adding the same handler twice creates two helpers and two cookies, and each
		/// needs its own remove. Nothing here checks h for null, so a null handler would also get a
		/// connection.
		/// </summary>
		public void add_KeyDown(global::NOTELib._DNoteEvents_KeyDownEventHandler h)
		{
			// All add and remove methods lock this same object, so the list, the connection point
			// and the Init check stay consistent across threads.
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					// The connection point, not the list, decides whether setup is needed. The two
					// are set and cleared together, so either would do.
					bool flag = this.m_ConnectionPoint == null;
					if (flag)
					{
						this.Init();
					}
					// A new helper per handler. Only one of its delegate fields is ever set, and
					// remove_ relies on that to tell apart helpers for different events.
					global::NOTELib._DNoteEvents_SinkHelper helper = new global::NOTELib._DNoteEvents_SinkHelper();
					int cookie = 0;
					// Registers the helper as the event sink with the COM source and receives the
					// cookie that names this one connection. If Advise throws, the helper is never
					// stored or listed, and the finally block still releases the lock.
					this.m_ConnectionPoint.Advise(helper, out cookie);
					helper.m_dwCookie = cookie;
					helper.m_KeyDownDelegate = h;
					// The list holds helpers for every event type together, so its Count is the
					// total number of live connections on this connection point.
					this.m_aEventSinkHelpers.Add(helper);
				}
				finally
				{
					// Runs on both normal exit and exception, so a failed Init or Advise never
					// leaves the provider locked.
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Unsubscribes one KeyDown registration. A handler that was never added, or a list that is
		/// already null, makes this a no-op. Nothing is thrown for a handler that is not found.
		/// </summary>
		public void remove_KeyDown(global::NOTELib._DNoteEvents_KeyDownEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					// The list is null before the first add and after the last remove, and in both
					// cases there is nothing to undo.
					bool flag = this.m_aEventSinkHelpers != null;
					if (flag)
					{
						int index = 0;
						// Read once before the loop. It is still the pre-removal size when checked
						// below, which is what makes the last-helper test work.
						int count = this.m_aEventSinkHelpers.Count;
						bool flag2 = 0 < count;
						if (flag2)
						{
							do
							{
								// Every element is a sink helper because only the add_ methods put
								// items into this list.
								global::NOTELib._DNoteEvents_SinkHelper helper = (global::NOTELib._DNoteEvents_SinkHelper)this.m_aEventSinkHelpers[index];
								// The null check skips helpers that were registered for other
								// events, since their KeyDown field is never set. Delegate Equals
								// compares target and method, so a new delegate over the same
								// method and instance still matches.
								bool flag3 = helper.m_KeyDownDelegate != null && helper.m_KeyDownDelegate.Equals(h);
								if (flag3)
								{
									// The helper leaves the list before Unadvise is called.
									// Because of that order, a throwing Unadvise still leaves it
									// out of the list.
									this.m_aEventSinkHelpers.RemoveAt(index);
									// The stored cookie tells the source which of its connections
									// to drop. Other handlers, even ones equal to h, keep their
									// own cookies.
									this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
									// count was taken before RemoveAt, so count <= 1 means the
									// list is now empty. For example, with 3 helpers and a match
									// at index 1, two remain and the connection stays. With 1
									// helper, this branch tears down the connection.
									bool flag4 = count <= 1;
									if (flag4)
									{
										// Drops the runtime's reference to the connection point.
										// Clearing the fields afterwards makes the next add run
										// Init and fetch it again from the container.
										System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
										break;
									}
									// Only the first match is removed per call, so a handler added
									// twice needs two removes.
									break;
								}
								else
								{
									// The index advances only on a miss. The loop exits on a hit,
									// so RemoveAt never shifts elements that have not been visited
									// yet.
									index++;
								}
							}
							while (index < count);
						}
					}
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Same registration steps as add_KeyDown, but the handler goes into m_FormatValueDelegate.
		/// That is the field remove_FormatValue matches on, so a FormatValue handler cannot be
		/// removed through any other event's remove method.
		/// </summary>
		public void add_FormatValue(global::NOTELib._DNoteEvents_FormatValueEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_ConnectionPoint == null;
					if (flag)
					{
						this.Init();
					}
					global::NOTELib._DNoteEvents_SinkHelper helper = new global::NOTELib._DNoteEvents_SinkHelper();
					int cookie = 0;
					this.m_ConnectionPoint.Advise(helper, out cookie);
					helper.m_dwCookie = cookie;
					helper.m_FormatValueDelegate = h;
					this.m_aEventSinkHelpers.Add(helper);
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Matches only on m_FormatValueDelegate. Teardown still depends on the total count across
		/// all events, so the connection survives while any other event has a handler.
		/// </summary>
		public void remove_FormatValue(global::NOTELib._DNoteEvents_FormatValueEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_aEventSinkHelpers != null;
					if (flag)
					{
						int index = 0;
						int count = this.m_aEventSinkHelpers.Count;
						bool flag2 = 0 < count;
						if (flag2)
						{
							do
							{
								global::NOTELib._DNoteEvents_SinkHelper helper = (global::NOTELib._DNoteEvents_SinkHelper)this.m_aEventSinkHelpers[index];
								bool flag3 = helper.m_FormatValueDelegate != null && helper.m_FormatValueDelegate.Equals(h);
								if (flag3)
								{
									this.m_aEventSinkHelpers.RemoveAt(index);
									this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
									bool flag4 = count <= 1;
									if (flag4)
									{
										System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
										break;
									}
									break;
								}
								else
								{
									index++;
								}
							}
							while (index < count);
						}
					}
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Registers a SelectChange handler on its own cookie, calling Init first if nothing is
		/// connected yet.
		/// </summary>
		public void add_SelectChange(global::NOTELib._DNoteEvents_SelectChangeEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_ConnectionPoint == null;
					if (flag)
					{
						this.Init();
					}
					global::NOTELib._DNoteEvents_SinkHelper helper = new global::NOTELib._DNoteEvents_SinkHelper();
					int cookie = 0;
					this.m_ConnectionPoint.Advise(helper, out cookie);
					helper.m_dwCookie = cookie;
					helper.m_SelectChangeDelegate = h;
					this.m_aEventSinkHelpers.Add(helper);
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Finds the first helper whose m_SelectChangeDelegate equals h, unadvises it, and releases
		/// the connection point only if that helper was the last one of any kind.
		/// </summary>
		public void remove_SelectChange(global::NOTELib._DNoteEvents_SelectChangeEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_aEventSinkHelpers != null;
					if (flag)
					{
						int index = 0;
						int count = this.m_aEventSinkHelpers.Count;
						bool flag2 = 0 < count;
						if (flag2)
						{
							do
							{
								global::NOTELib._DNoteEvents_SinkHelper helper = (global::NOTELib._DNoteEvents_SinkHelper)this.m_aEventSinkHelpers[index];
								bool flag3 = helper.m_SelectChangeDelegate != null && helper.m_SelectChangeDelegate.Equals(h);
								if (flag3)
								{
									this.m_aEventSinkHelpers.RemoveAt(index);
									this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
									bool flag4 = count <= 1;
									if (flag4)
									{
										System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
										break;
									}
									break;
								}
								else
								{
									index++;
								}
							}
							while (index < count);
						}
					}
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Click registration. Its helper is stored in m_ClickDelegate and counts toward the shared
		/// total that keeps the connection open.
		/// </summary>
		public void add_Click(global::NOTELib._DNoteEvents_ClickEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_ConnectionPoint == null;
					if (flag)
					{
						this.Init();
					}
					global::NOTELib._DNoteEvents_SinkHelper helper = new global::NOTELib._DNoteEvents_SinkHelper();
					int cookie = 0;
					this.m_ConnectionPoint.Advise(helper, out cookie);
					helper.m_dwCookie = cookie;
					helper.m_ClickDelegate = h;
					this.m_aEventSinkHelpers.Add(helper);
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Removes the first Click helper equal to h. Helpers with a null m_ClickDelegate belong to
		/// other events and are skipped.
		/// </summary>
		public void remove_Click(global::NOTELib._DNoteEvents_ClickEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_aEventSinkHelpers != null;
					if (flag)
					{
						int index = 0;
						int count = this.m_aEventSinkHelpers.Count;
						bool flag2 = 0 < count;
						if (flag2)
						{
							do
							{
								global::NOTELib._DNoteEvents_SinkHelper helper = (global::NOTELib._DNoteEvents_SinkHelper)this.m_aEventSinkHelpers[index];
								bool flag3 = helper.m_ClickDelegate != null && helper.m_ClickDelegate.Equals(h);
								if (flag3)
								{
									this.m_aEventSinkHelpers.RemoveAt(index);
									this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
									bool flag4 = count <= 1;
									if (flag4)
									{
										System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
										break;
									}
									break;
								}
								else
								{
									index++;
								}
							}
							while (index < count);
						}
					}
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// DblClick registration. It is separate from Click: each event has its own delegate field
		/// and its own helpers.
		/// </summary>
		public void add_DblClick(global::NOTELib._DNoteEvents_DblClickEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_ConnectionPoint == null;
					if (flag)
					{
						this.Init();
					}
					global::NOTELib._DNoteEvents_SinkHelper helper = new global::NOTELib._DNoteEvents_SinkHelper();
					int cookie = 0;
					this.m_ConnectionPoint.Advise(helper, out cookie);
					helper.m_dwCookie = cookie;
					helper.m_DblClickDelegate = h;
					this.m_aEventSinkHelpers.Add(helper);
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Undoes one DblClick registration. A handler that is not found leaves the list and the
		/// connection untouched.
		/// </summary>
		public void remove_DblClick(global::NOTELib._DNoteEvents_DblClickEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_aEventSinkHelpers != null;
					if (flag)
					{
						int index = 0;
						int count = this.m_aEventSinkHelpers.Count;
						bool flag2 = 0 < count;
						if (flag2)
						{
							do
							{
								global::NOTELib._DNoteEvents_SinkHelper helper = (global::NOTELib._DNoteEvents_SinkHelper)this.m_aEventSinkHelpers[index];
								bool flag3 = helper.m_DblClickDelegate != null && helper.m_DblClickDelegate.Equals(h);
								if (flag3)
								{
									this.m_aEventSinkHelpers.RemoveAt(index);
									this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
									bool flag4 = count <= 1;
									if (flag4)
									{
										System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
										break;
									}
									break;
								}
								else
								{
									index++;
								}
							}
							while (index < count);
						}
					}
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// QueryData registration, which also starts the connection when this is the first handler
		/// of any event.
		/// </summary>
		public void add_QueryData(global::NOTELib._DNoteEvents_QueryDataEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_ConnectionPoint == null;
					if (flag)
					{
						this.Init();
					}
					global::NOTELib._DNoteEvents_SinkHelper helper = new global::NOTELib._DNoteEvents_SinkHelper();
					int cookie = 0;
					this.m_ConnectionPoint.Advise(helper, out cookie);
					helper.m_dwCookie = cookie;
					helper.m_QueryDataDelegate = h;
					this.m_aEventSinkHelpers.Add(helper);
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Matches on m_QueryDataDelegate only. QueryData_IE handlers live in a different field and
		/// are not touched here.
		/// </summary>
		public void remove_QueryData(global::NOTELib._DNoteEvents_QueryDataEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_aEventSinkHelpers != null;
					if (flag)
					{
						int index = 0;
						int count = this.m_aEventSinkHelpers.Count;
						bool flag2 = 0 < count;
						if (flag2)
						{
							do
							{
								global::NOTELib._DNoteEvents_SinkHelper helper = (global::NOTELib._DNoteEvents_SinkHelper)this.m_aEventSinkHelpers[index];
								bool flag3 = helper.m_QueryDataDelegate != null && helper.m_QueryDataDelegate.Equals(h);
								if (flag3)
								{
									this.m_aEventSinkHelpers.RemoveAt(index);
									this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
									bool flag4 = count <= 1;
									if (flag4)
									{
										System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
										break;
									}
									break;
								}
								else
								{
									index++;
								}
							}
							while (index < count);
						}
					}
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// MultiEvents registration. One Advise per handler, with the cookie kept in the helper for
		/// the later Unadvise.
		/// </summary>
		public void add_MultiEvents(global::NOTELib._DNoteEvents_MultiEventsEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_ConnectionPoint == null;
					if (flag)
					{
						this.Init();
					}
					global::NOTELib._DNoteEvents_SinkHelper helper = new global::NOTELib._DNoteEvents_SinkHelper();
					int cookie = 0;
					this.m_ConnectionPoint.Advise(helper, out cookie);
					helper.m_dwCookie = cookie;
					helper.m_MultiEventsDelegate = h;
					this.m_aEventSinkHelpers.Add(helper);
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Removes one MultiEvents registration and tears down the connection when the list held
		/// just that helper.
		/// </summary>
		public void remove_MultiEvents(global::NOTELib._DNoteEvents_MultiEventsEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_aEventSinkHelpers != null;
					if (flag)
					{
						int index = 0;
						int count = this.m_aEventSinkHelpers.Count;
						bool flag2 = 0 < count;
						if (flag2)
						{
							do
							{
								global::NOTELib._DNoteEvents_SinkHelper helper = (global::NOTELib._DNoteEvents_SinkHelper)this.m_aEventSinkHelpers[index];
								bool flag3 = helper.m_MultiEventsDelegate != null && helper.m_MultiEventsDelegate.Equals(h);
								if (flag3)
								{
									this.m_aEventSinkHelpers.RemoveAt(index);
									this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
									bool flag4 = count <= 1;
									if (flag4)
									{
										System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
										break;
									}
									break;
								}
								else
								{
									index++;
								}
							}
							while (index < count);
						}
					}
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// MousePos registration, done under the shared lock like every other add method.
		/// </summary>
		public void add_MousePos(global::NOTELib._DNoteEvents_MousePosEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_ConnectionPoint == null;
					if (flag)
					{
						this.Init();
					}
					global::NOTELib._DNoteEvents_SinkHelper helper = new global::NOTELib._DNoteEvents_SinkHelper();
					int cookie = 0;
					this.m_ConnectionPoint.Advise(helper, out cookie);
					helper.m_dwCookie = cookie;
					helper.m_MousePosDelegate = h;
					this.m_aEventSinkHelpers.Add(helper);
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Scans from the front for a helper whose m_MousePosDelegate equals h, so the oldest equal
		/// registration goes first.
		/// </summary>
		public void remove_MousePos(global::NOTELib._DNoteEvents_MousePosEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_aEventSinkHelpers != null;
					if (flag)
					{
						int index = 0;
						int count = this.m_aEventSinkHelpers.Count;
						bool flag2 = 0 < count;
						if (flag2)
						{
							do
							{
								global::NOTELib._DNoteEvents_SinkHelper helper = (global::NOTELib._DNoteEvents_SinkHelper)this.m_aEventSinkHelpers[index];
								bool flag3 = helper.m_MousePosDelegate != null && helper.m_MousePosDelegate.Equals(h);
								if (flag3)
								{
									this.m_aEventSinkHelpers.RemoveAt(index);
									this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
									bool flag4 = count <= 1;
									if (flag4)
									{
										System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
										break;
									}
									break;
								}
								else
								{
									index++;
								}
							}
							while (index < count);
						}
					}
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// QueryDisplayText registration, stored in m_QueryDisplayTextDelegate.
		/// </summary>
		public void add_QueryDisplayText(global::NOTELib._DNoteEvents_QueryDisplayTextEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_ConnectionPoint == null;
					if (flag)
					{
						this.Init();
					}
					global::NOTELib._DNoteEvents_SinkHelper helper = new global::NOTELib._DNoteEvents_SinkHelper();
					int cookie = 0;
					this.m_ConnectionPoint.Advise(helper, out cookie);
					helper.m_dwCookie = cookie;
					helper.m_QueryDisplayTextDelegate = h;
					this.m_aEventSinkHelpers.Add(helper);
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Undoes one QueryDisplayText registration. A null list, meaning nothing is connected,
		/// returns at once.
		/// </summary>
		public void remove_QueryDisplayText(global::NOTELib._DNoteEvents_QueryDisplayTextEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_aEventSinkHelpers != null;
					if (flag)
					{
						int index = 0;
						int count = this.m_aEventSinkHelpers.Count;
						bool flag2 = 0 < count;
						if (flag2)
						{
							do
							{
								global::NOTELib._DNoteEvents_SinkHelper helper = (global::NOTELib._DNoteEvents_SinkHelper)this.m_aEventSinkHelpers[index];
								bool flag3 = helper.m_QueryDisplayTextDelegate != null && helper.m_QueryDisplayTextDelegate.Equals(h);
								if (flag3)
								{
									this.m_aEventSinkHelpers.RemoveAt(index);
									this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
									bool flag4 = count <= 1;
									if (flag4)
									{
										System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
										break;
									}
									break;
								}
								else
								{
									index++;
								}
							}
							while (index < count);
						}
					}
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// ExtEvent registration. It calls Init if the connection point was released by an earlier
		/// last remove.
		/// </summary>
		public void add_ExtEvent(global::NOTELib._DNoteEvents_ExtEventEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_ConnectionPoint == null;
					if (flag)
					{
						this.Init();
					}
					global::NOTELib._DNoteEvents_SinkHelper helper = new global::NOTELib._DNoteEvents_SinkHelper();
					int cookie = 0;
					this.m_ConnectionPoint.Advise(helper, out cookie);
					helper.m_dwCookie = cookie;
					helper.m_ExtEventDelegate = h;
					this.m_aEventSinkHelpers.Add(helper);
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Removes the first ExtEvent helper equal to h and unadvises its cookie.
		/// </summary>
		public void remove_ExtEvent(global::NOTELib._DNoteEvents_ExtEventEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_aEventSinkHelpers != null;
					if (flag)
					{
						int index = 0;
						int count = this.m_aEventSinkHelpers.Count;
						bool flag2 = 0 < count;
						if (flag2)
						{
							do
							{
								global::NOTELib._DNoteEvents_SinkHelper helper = (global::NOTELib._DNoteEvents_SinkHelper)this.m_aEventSinkHelpers[index];
								bool flag3 = helper.m_ExtEventDelegate != null && helper.m_ExtEventDelegate.Equals(h);
								if (flag3)
								{
									this.m_aEventSinkHelpers.RemoveAt(index);
									this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
									bool flag4 = count <= 1;
									if (flag4)
									{
										System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
										break;
									}
									break;
								}
								else
								{
									index++;
								}
							}
							while (index < count);
						}
					}
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// OnReplaceKey registration, each handler on its own connection cookie.
		/// </summary>
		public void add_OnReplaceKey(global::NOTELib._DNoteEvents_OnReplaceKeyEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_ConnectionPoint == null;
					if (flag)
					{
						this.Init();
					}
					global::NOTELib._DNoteEvents_SinkHelper helper = new global::NOTELib._DNoteEvents_SinkHelper();
					int cookie = 0;
					this.m_ConnectionPoint.Advise(helper, out cookie);
					helper.m_dwCookie = cookie;
					helper.m_OnReplaceKeyDelegate = h;
					this.m_aEventSinkHelpers.Add(helper);
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Matches on m_OnReplaceKeyDelegate. After the last helper of any event is removed, both
		/// shared fields become null.
		/// </summary>
		public void remove_OnReplaceKey(global::NOTELib._DNoteEvents_OnReplaceKeyEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_aEventSinkHelpers != null;
					if (flag)
					{
						int index = 0;
						int count = this.m_aEventSinkHelpers.Count;
						bool flag2 = 0 < count;
						if (flag2)
						{
							do
							{
								global::NOTELib._DNoteEvents_SinkHelper helper = (global::NOTELib._DNoteEvents_SinkHelper)this.m_aEventSinkHelpers[index];
								bool flag3 = helper.m_OnReplaceKeyDelegate != null && helper.m_OnReplaceKeyDelegate.Equals(h);
								if (flag3)
								{
									this.m_aEventSinkHelpers.RemoveAt(index);
									this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
									bool flag4 = count <= 1;
									if (flag4)
									{
										System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
										break;
									}
									break;
								}
								else
								{
									index++;
								}
							}
							while (index < count);
						}
					}
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// NotifyBeenUnited registration, stored in m_NotifyBeenUnitedDelegate.
		/// </summary>
		public void add_NotifyBeenUnited(global::NOTELib._DNoteEvents_NotifyBeenUnitedEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_ConnectionPoint == null;
					if (flag)
					{
						this.Init();
					}
					global::NOTELib._DNoteEvents_SinkHelper helper = new global::NOTELib._DNoteEvents_SinkHelper();
					int cookie = 0;
					this.m_ConnectionPoint.Advise(helper, out cookie);
					helper.m_dwCookie = cookie;
					helper.m_NotifyBeenUnitedDelegate = h;
					this.m_aEventSinkHelpers.Add(helper);
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Removes one NotifyBeenUnited registration. Equal handlers added more than once need one
		/// call each.
		/// </summary>
		public void remove_NotifyBeenUnited(global::NOTELib._DNoteEvents_NotifyBeenUnitedEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_aEventSinkHelpers != null;
					if (flag)
					{
						int index = 0;
						int count = this.m_aEventSinkHelpers.Count;
						bool flag2 = 0 < count;
						if (flag2)
						{
							do
							{
								global::NOTELib._DNoteEvents_SinkHelper helper = (global::NOTELib._DNoteEvents_SinkHelper)this.m_aEventSinkHelpers[index];
								bool flag3 = helper.m_NotifyBeenUnitedDelegate != null && helper.m_NotifyBeenUnitedDelegate.Equals(h);
								if (flag3)
								{
									this.m_aEventSinkHelpers.RemoveAt(index);
									this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
									bool flag4 = count <= 1;
									if (flag4)
									{
										System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
										break;
									}
									break;
								}
								else
								{
									index++;
								}
							}
							while (index < count);
						}
					}
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// FormatValue_IE registration. Its field is separate from m_FormatValueDelegate, so the
		/// two events are subscribed and removed on their own.
		/// </summary>
		public void add_FormatValue_IE(global::NOTELib._DNoteEvents_FormatValue_IEEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_ConnectionPoint == null;
					if (flag)
					{
						this.Init();
					}
					global::NOTELib._DNoteEvents_SinkHelper helper = new global::NOTELib._DNoteEvents_SinkHelper();
					int cookie = 0;
					this.m_ConnectionPoint.Advise(helper, out cookie);
					helper.m_dwCookie = cookie;
					helper.m_FormatValue_IEDelegate = h;
					this.m_aEventSinkHelpers.Add(helper);
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Matches only on m_FormatValue_IEDelegate, so FormatValue handlers stay in place.
		/// </summary>
		public void remove_FormatValue_IE(global::NOTELib._DNoteEvents_FormatValue_IEEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_aEventSinkHelpers != null;
					if (flag)
					{
						int index = 0;
						int count = this.m_aEventSinkHelpers.Count;
						bool flag2 = 0 < count;
						if (flag2)
						{
							do
							{
								global::NOTELib._DNoteEvents_SinkHelper helper = (global::NOTELib._DNoteEvents_SinkHelper)this.m_aEventSinkHelpers[index];
								bool flag3 = helper.m_FormatValue_IEDelegate != null && helper.m_FormatValue_IEDelegate.Equals(h);
								if (flag3)
								{
									this.m_aEventSinkHelpers.RemoveAt(index);
									this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
									bool flag4 = count <= 1;
									if (flag4)
									{
										System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
										break;
									}
									break;
								}
								else
								{
									index++;
								}
							}
							while (index < count);
						}
					}
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// QueryData_IE registration. It is kept apart from QueryData by its own delegate field.
		/// </summary>
		public void add_QueryData_IE(global::NOTELib._DNoteEvents_QueryData_IEEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_ConnectionPoint == null;
					if (flag)
					{
						this.Init();
					}
					global::NOTELib._DNoteEvents_SinkHelper helper = new global::NOTELib._DNoteEvents_SinkHelper();
					int cookie = 0;
					this.m_ConnectionPoint.Advise(helper, out cookie);
					helper.m_dwCookie = cookie;
					helper.m_QueryData_IEDelegate = h;
					this.m_aEventSinkHelpers.Add(helper);
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Removes the first QueryData_IE helper equal to h and releases the connection point if no
		/// helpers remain.
		/// </summary>
		public void remove_QueryData_IE(global::NOTELib._DNoteEvents_QueryData_IEEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_aEventSinkHelpers != null;
					if (flag)
					{
						int index = 0;
						int count = this.m_aEventSinkHelpers.Count;
						bool flag2 = 0 < count;
						if (flag2)
						{
							do
							{
								global::NOTELib._DNoteEvents_SinkHelper helper = (global::NOTELib._DNoteEvents_SinkHelper)this.m_aEventSinkHelpers[index];
								bool flag3 = helper.m_QueryData_IEDelegate != null && helper.m_QueryData_IEDelegate.Equals(h);
								if (flag3)
								{
									this.m_aEventSinkHelpers.RemoveAt(index);
									this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
									bool flag4 = count <= 1;
									if (flag4)
									{
										System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
										break;
									}
									break;
								}
								else
								{
									index++;
								}
							}
							while (index < count);
						}
					}
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// QueryExtEntry_IE registration, the same Advise-and-store sequence as the other add
		/// methods.
		/// </summary>
		public void add_QueryExtEntry_IE(global::NOTELib._DNoteEvents_QueryExtEntry_IEEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_ConnectionPoint == null;
					if (flag)
					{
						this.Init();
					}
					global::NOTELib._DNoteEvents_SinkHelper helper = new global::NOTELib._DNoteEvents_SinkHelper();
					int cookie = 0;
					this.m_ConnectionPoint.Advise(helper, out cookie);
					helper.m_dwCookie = cookie;
					helper.m_QueryExtEntry_IEDelegate = h;
					this.m_aEventSinkHelpers.Add(helper);
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Undoes one QueryExtEntry_IE registration under the shared lock.
		/// </summary>
		public void remove_QueryExtEntry_IE(global::NOTELib._DNoteEvents_QueryExtEntry_IEEventHandler h)
		{
			System.Threading.Monitor.Enter(this);
			checked
			{
				try
				{
					bool flag = this.m_aEventSinkHelpers != null;
					if (flag)
					{
						int index = 0;
						int count = this.m_aEventSinkHelpers.Count;
						bool flag2 = 0 < count;
						if (flag2)
						{
							do
							{
								global::NOTELib._DNoteEvents_SinkHelper helper = (global::NOTELib._DNoteEvents_SinkHelper)this.m_aEventSinkHelpers[index];
								bool flag3 = helper.m_QueryExtEntry_IEDelegate != null && helper.m_QueryExtEntry_IEDelegate.Equals(h);
								if (flag3)
								{
									this.m_aEventSinkHelpers.RemoveAt(index);
									this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
									bool flag4 = count <= 1;
									if (flag4)
									{
										System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
										this.m_ConnectionPoint = null;
										this.m_aEventSinkHelpers = null;
										break;
									}
									break;
								}
								else
								{
									index++;
								}
							}
							while (index < count);
						}
					}
				}
				finally
				{
					System.Threading.Monitor.Exit(this);
				}
			}
		}
		
		/// <summary>
		/// Explicit cleanup path for callers that do not want to wait for garbage collection.
		/// </summary>
		public void Dispose()
		{
			// Runs the type's finalization cleanup directly. The call after it removes the object
			// from the finalization queue so that cleanup does not run a second time.
			this.Finalize();
			System.GC.SuppressFinalize(this);
		}
		
		/// <summary>
		/// Set once in the constructor and never cleared, so the provider can reconnect any number
		/// of times.
		/// </summary>
		private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
		
		/// <summary>
		/// One sink helper per live registration, for all events together. It is null before the
		/// first add and after the last remove.
		/// </summary>
		private System.Collections.ArrayList m_aEventSinkHelpers;
		
		/// <summary>
		/// Null means not connected. The add methods test it to decide whether Init must run first.
		/// </summary>
		private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
	}
	/// <summary>
	/// Print and edit action codes. Many members are aliases sharing a value, and each unassigned
	/// member takes the previous member's value plus one, counting aliases. So KN_PrintSelect is 2,
	/// KN_PrintDirect and its two aliases are 3, KN_PrintPreview is 4, KN_PageSetup is 5,
	/// KN_PrintPreviewEmb is 6, and KN_CloseEmbPrt is 7.
	/// </summary>
	public enum KN_ACTION
	{
		KN_PrinterSetup = 1,
		knActionSetupPrint = KN_PrinterSetup,
		/// <summary>
		/// Follows the alias knActionSetupPrint, which is 1, so this member becomes 2. Inserting a
		/// member above it would shift every implicit value below it.
		/// </summary>
		KN_PrintSelect,
		KN_PrintDirect,
		knActionPrint = KN_PrintDirect,
		KN_PRINT = KN_PrintDirect,
		KN_PrintPreview,
		knActionPreview = KN_PrintPreview,
		KN_PREVIEW = KN_PrintPreview,
		KN_PageSetup,
		knActionPageSetup = KN_PageSetup,
		KN_PrintPreviewEmb,
		KN_CloseEmbPrt,
		/// <summary>
		/// Restarts the numbering at 1000. Copy, Paste, Clear, Undo and Redo follow as 1001 to
		/// 1005, each shared with its knAction alias.
		/// </summary>
		KN_Cut = 1000,
		knActionCut = KN_Cut,
		KN_Copy,
		knActionCopy = KN_Copy,
		KN_Paste,
		knActionPaste = KN_Paste,
		KN_Clear,
		knActionClear = KN_Clear,
		KN_Undo,
		knActionUndo = KN_Undo,
		KN_Redo,
		knActionRedo = KN_Redo
	}
	/// <summary>
	/// Drawing modes numbered from 0: KN_SELECT is 0, then 1, 2 and 3 for line, rect and text, each
	/// paired with a knDraw alias.
	/// </summary>
	public enum KN_DRAWMODE
	{
		KN_SELECT,
		knDrawSelect = KN_SELECT,
		KN_LINE,
		knDrawLine = KN_LINE,
		KN_RECT,
		knDrawRect = KN_RECT,
		KN_TEXT,
		knDrawText = KN_TEXT,
		/// <summary>
		/// Has no alias and takes 4, one past KN_TEXT's alias knDrawText.
		/// </summary>
		KN_ACTIVE_IMAGE
	}
	/// <summary>
	/// Both members have explicit values, so adding members here does not renumber them.
	/// </summary>
	public enum KN_FILE_VERSION
	{
		KN_FILE_UNDER_10_4_0_1 = 10401,
		KN_FILE_CUR_VERSION = 999999
	}
	/// <summary>
	/// Starts at 1, so KN_PrnVisible is 2 and KN_EnableEdit is 3. No member has the value 0.
	/// </summary>
	public enum KN_LAYERPROP
	{
		KN_CurLayer = 1,
		KN_PrnVisible,
		KN_EnableEdit
	}
	/// <summary>
	/// Its only member has the implicit value 0.
	/// </summary>
	public enum KN_PAR_TYPE
	{
		KN_PAR_SETCELLUNITE
	}
	/// <summary>
	/// Values 1 to 4 for left, right, top and bottom, each shared with a knAlign alias.
	/// </summary>
	public enum KN_ALIGN
	{
		KN_Left = 1,
		knAlignLeft = KN_Left,
		KN_Right,
		knAlignRight = KN_Right,
		KN_Top,
		knAlignTop = KN_Top,
		KN_Bottom,
		knAlignBottom = KN_Bottom
	}
	/// <summary>
	/// KN_Height is 1, KN_Width is 2 and KN_Both is 3, each with a knSame alias of equal value.
	/// </summary>
	public enum KN_SAME
	{
		KN_Height = 1,
		knSameHeight = KN_Height,
		KN_Width,
		knSameWidth = KN_Width,
		KN_Both,
		knSameBoth = KN_Both
	}
	/// <summary>
	/// Numbered from 0. KN_SET_FOOTHEAD is 0, KN_SET_PROPERTY and knSetupUnit are 1, and
	/// KN_SET_WHOLE and knSetupPage are 2.
	/// </summary>
	public enum KN_SETUP
	{
		KN_SET_FOOTHEAD,
		KN_SET_PROPERTY,
		knSetupUnit = KN_SET_PROPERTY,
		/// <summary>
		/// Follows the alias knSetupUnit, which is 1, so it becomes 2 and its alias knSetupPage
		/// equals 2 as well.
		/// </summary>
		KN_SET_WHOLE,
		knSetupPage = KN_SET_WHOLE
	}
}
