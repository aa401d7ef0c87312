/*
 * Bridges the COM connection-point events of the wrapped object to .NET delegates. The constructor
 * keeps the object as an IConnectionPointContainer, and the first add_ call runs Init, which finds
 * the connection point for one fixed event interface and creates the shared helper list. Each add_
 * method makes a new sink helper, registers it with Advise, stores the returned cookie and one
 * delegate on it, and appends it to the list. Each remove_ method finds the first helper with an
 * equal delegate in the matching field and unadvises it; when that was the last helper, it
 * releases the connection point and nulls both fields. All thirteen event kinds share that one
 * list and one connection point, and every add_ and remove_ runs under lock(this).
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Collections;
namespace DXFREADER2lib
{
    internal sealed partial class __DXFReader_EventProvider : IDisposable
    {
        /// <summary>
        /// The cast throws InvalidCastException right here if container does not implement
        /// IConnectionPointContainer. No COM connection is made yet: the connection point is looked
        /// up only when the first handler is added.
        /// </summary>
        public __DXFReader_EventProvider(Object container)
        {
            m_ConnectionPointContainer = (IConnectionPointContainer)container;
        }
        /// <summary>
        /// Called only from the add_ methods, inside the lock, and only when m_ConnectionPoint is
        /// null. That happens on the first subscription and again after the last helper was removed
        /// and released. Every later add_ appends to the list this call creates.
        /// </summary>
        private void Init()
        {
            IConnectionPoint pConnectionPoint = null;
            // FindConnectionPoint looks up the outgoing interface by this identifier. The
            // Guid(byte[]) constructor requires exactly 16 bytes and throws for any other length.
            Guid riid = new Guid(
                new byte[16]{0xCA, 0xCC, 0x24, 0x90, 0x9B, 0x3D, 0x28, 0x42, 0x93, 
                0xC5, 0x9E, 0x95, 0xF2, 0x00, 0x8A, 0x20});

            // riid is passed by ref because the COM signature takes a pointer. If the container
            // does not offer this interface, the call throws and neither field below is assigned.
            m_ConnectionPointContainer.FindConnectionPoint(ref riid, out pConnectionPoint);
            // Assigned only after the lookup succeeds, so a failed Init leaves m_ConnectionPoint
            // null and the next add_ call simply tries Init again.
            m_ConnectionPoint = pConnectionPoint;
            // This single list holds helpers for every event kind, and the remove_ methods use its
            // total count to decide when the connection point can be released.
            m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Each call makes its own COM connection. Adding the same handler twice yields two helpers
        /// and two Advise cookies, so it needs two remove_MouseDown calls to be fully detached.
        /// </summary>
        public void add_MouseDown(__DXFReader_MouseDownEventHandler handler)
        {
            __DXFReader_SinkHelper newSinkHelper;
            Int32 cookie;

            // lock(this) serializes all add_ and remove_ calls on this provider, so Init cannot
            // run twice at once and list changes never interleave.
            lock(this)
            {
                // Lazy setup: the connection point is held only while at least one helper is
                // registered, and is rebuilt here after a full release.
                if (m_ConnectionPoint == null)
                    Init();

                // One sink object per subscription; only its m_MouseDownDelegate is set below,
                // which is how the remove_ methods tell which event a helper belongs to.
                newSinkHelper = new __DXFReader_SinkHelper();
                cookie = 0;
                // Advise hands the sink to the COM object and returns the cookie for this
                // connection. If it throws, the lines below are skipped, the helper never reaches
                // the list, and the lock statement still releases the lock.
                m_ConnectionPoint.Advise(newSinkHelper, out cookie);
                // Keeping the cookie on the helper lets remove_MouseDown later call Unadvise for
                // exactly this connection and no other.
                newSinkHelper.m_dwCookie = cookie;
                newSinkHelper.m_MouseDownDelegate = handler;
                m_aEventSinkHelpers.Add(newSinkHelper);
            }
        }
        /// <summary>
        /// Does nothing when the list is null (nothing subscribed, or everything released) or when
        /// no helper holds an equal delegate. Delegate.Equals compares target and method, so a new
        /// delegate built for the same method on the same object still matches.
        /// </summary>
        public void remove_MouseDown(__DXFReader_MouseDownEventHandler handler)
        {
            Int32 helperCount;
            Int32 counter;
            __DXFReader_SinkHelper spTempHelper;

            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    // Captured before any removal, and it counts helpers of every event kind, not
                    // just MouseDown ones. For example, two Click helpers and one MouseDown helper
                    // give 3.
                    helperCount = m_aEventSinkHelpers.Count;
                    // The loop exits via break on the first match, so removing an element never
                    // shifts an index that is read again. Only one of several equal subscriptions
                    // is removed per call.
                    for (counter = 0; counter < helperCount; counter++)
                    {
                        spTempHelper = (__DXFReader_SinkHelper)m_aEventSinkHelpers[counter];
                        // The null check skips helpers created by the other add_ methods, which
                        // set a different delegate field and leave this one unassigned.
                        if (spTempHelper.m_MouseDownDelegate != null && spTempHelper.m_MouseDownDelegate.Equals(handler))
                        {
                            // The helper leaves the list before Unadvise runs; if Unadvise throws,
                            // the helper is already gone from the list.
                            m_aEventSinkHelpers.RemoveAt(counter);
                            m_ConnectionPoint.Unadvise(spTempHelper.m_dwCookie);
                            // Worked example: with three helpers and the match at index 1,
                            // helperCount is 3, so only that helper is removed and unadvised and
                            // the connection point stays. With a single helper, helperCount is 1,
                            // the list is now empty, and the connection point is released.
                            if (helperCount == 1)
                            {
                                // last track released, release it
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                // Nulling both fields puts the provider back in its starting
                                // state, so the next add_ for any event goes through Init and gets
                                // a fresh connection point and list.
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Same pattern as add_MouseDown, but the handler is stored in m_MouseMoveDelegate. The
        /// helper joins the shared list, so its presence keeps the connection point alive for every
        /// other event too.
        /// </summary>
        public void add_MouseMove(__DXFReader_MouseMoveEventHandler handler)
        {
            __DXFReader_SinkHelper newSinkHelper;
            Int32 cookie;

            lock(this)
            {
                // A null connection point here means no helper of any kind is registered. Init
                // then rebuilds both the connection point and the list before the first Advise.
                if (m_ConnectionPoint == null)
                    Init();

                newSinkHelper = new __DXFReader_SinkHelper();
                cookie = 0;
                // The cookie comes back only through the out parameter; the earlier zero
                // assignment just gives the local a definite value.
                m_ConnectionPoint.Advise(newSinkHelper, out cookie);
                newSinkHelper.m_dwCookie = cookie;
                newSinkHelper.m_MouseMoveDelegate = handler;
                m_aEventSinkHelpers.Add(newSinkHelper);
            }
        }
        /// <summary>
        /// Matches only helpers whose m_MouseMoveDelegate equals handler. A handler never added, or
        /// already removed, leaves everything unchanged.
        /// </summary>
        public void remove_MouseMove(__DXFReader_MouseMoveEventHandler handler)
        {
            Int32 helperCount;
            Int32 counter;
            __DXFReader_SinkHelper spTempHelper;

            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    // Because this count spans all event kinds, removing the last MouseMove
                    // handler keeps the connection point while helpers for other events remain.
                    helperCount = m_aEventSinkHelpers.Count;
                    for (counter = 0; counter < helperCount; counter++)
                    {
                        spTempHelper = (__DXFReader_SinkHelper)m_aEventSinkHelpers[counter];
                        if (spTempHelper.m_MouseMoveDelegate != null && spTempHelper.m_MouseMoveDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(counter);
                            m_ConnectionPoint.Unadvise(spTempHelper.m_dwCookie);
                            // True only when this helper was the sole entry in the whole list, so
                            // releasing the connection point cannot cut off another subscriber.
                            if (helperCount == 1)
                            {
                                // last track released, release it
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                // After this, m_aEventSinkHelpers is null as well, so later
                                // remove_ calls return at the null check until an add_ runs Init
                                // again.
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Stores the handler in m_MouseUpDelegate on a new helper with its own Advise connection;
        /// the helper is appended after any helpers already in the list.
        /// </summary>
        public void add_MouseUp(__DXFReader_MouseUpEventHandler handler)
        {
            __DXFReader_SinkHelper newSinkHelper;
            Int32 cookie;

            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();

                newSinkHelper = new __DXFReader_SinkHelper();
                cookie = 0;
                // The connection point must be non-null here: either it was already set or Init
                // has just assigned it, because Init throws rather than return without one.
                m_ConnectionPoint.Advise(newSinkHelper, out cookie);
                newSinkHelper.m_dwCookie = cookie;
                newSinkHelper.m_MouseUpDelegate = handler;
                m_aEventSinkHelpers.Add(newSinkHelper);
            }
        }
        /// <summary>
        /// Removes at most one MouseUp subscription per call, the earliest one added that still
        /// matches.
        /// </summary>
        public void remove_MouseUp(__DXFReader_MouseUpEventHandler handler)
        {
            Int32 helperCount;
            Int32 counter;
            __DXFReader_SinkHelper spTempHelper;

            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    helperCount = m_aEventSinkHelpers.Count;
                    for (counter = 0; counter < helperCount; counter++)
                    {
                        spTempHelper = (__DXFReader_SinkHelper)m_aEventSinkHelpers[counter];
                        // Helpers added for MouseDown, Click or other events have a null
                        // m_MouseUpDelegate here and are passed over.
                        if (spTempHelper.m_MouseUpDelegate != null && spTempHelper.m_MouseUpDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(counter);
                            // Unadvise takes the stored cookie, not the handler, so the sink
                            // unregistered is exactly the one whose delegate matched.
                            m_ConnectionPoint.Unadvise(spTempHelper.m_dwCookie);
                            if (helperCount == 1)
                            {
                                // last track released, release it
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Adds a Click subscription using the same steps: Init if needed, a new helper, Advise,
        /// then record the cookie and delegate.
        /// </summary>
        public void add_Click(__DXFReader_ClickEventHandler handler)
        {
            __DXFReader_SinkHelper newSinkHelper;
            Int32 cookie;

            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();

                newSinkHelper = new __DXFReader_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(newSinkHelper, out cookie);
                newSinkHelper.m_dwCookie = cookie;
                newSinkHelper.m_ClickDelegate = handler;
                // The list entry is what remove_Click searches later; a helper that is advised but
                // not listed could not be found to unadvise.
                m_aEventSinkHelpers.Add(newSinkHelper);
            }
        }
        /// <summary>
        /// Search order is list order, so when the same handler was added more than once, the
        /// oldest registration is removed first.
        /// </summary>
        public void remove_Click(__DXFReader_ClickEventHandler handler)
        {
            Int32 helperCount;
            Int32 counter;
            __DXFReader_SinkHelper spTempHelper;

            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    helperCount = m_aEventSinkHelpers.Count;
                    for (counter = 0; counter < helperCount; counter++)
                    {
                        spTempHelper = (__DXFReader_SinkHelper)m_aEventSinkHelpers[counter];
                        if (spTempHelper.m_ClickDelegate != null && spTempHelper.m_ClickDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(counter);
                            m_ConnectionPoint.Unadvise(spTempHelper.m_dwCookie);
                            // Example: one Click and one KeyUp helper registered; removing the
                            // Click handler sees helperCount 2, so the KeyUp connection keeps
                            // working.
                            if (helperCount == 1)
                            {
                                // last track released, release it
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Registers a DblClick handler on its own helper and connection; other helpers already in
        /// the list are left untouched.
        /// </summary>
        public void add_DblClick(__DXFReader_DblClickEventHandler handler)
        {
            __DXFReader_SinkHelper newSinkHelper;
            Int32 cookie;

            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();

                newSinkHelper = new __DXFReader_SinkHelper();
                cookie = 0;
                // Called while the lock is held, so no remove_ call can release m_ConnectionPoint
                // between the null check above and this Advise.
                m_ConnectionPoint.Advise(newSinkHelper, out cookie);
                newSinkHelper.m_dwCookie = cookie;
                newSinkHelper.m_DblClickDelegate = handler;
                m_aEventSinkHelpers.Add(newSinkHelper);
            }
        }
        /// <summary>
        /// Mirrors remove_MouseDown for m_DblClickDelegate: find the first equal delegate, drop it
        /// from the list, unadvise, and release everything if it was the last helper.
        /// </summary>
        public void remove_DblClick(__DXFReader_DblClickEventHandler handler)
        {
            Int32 helperCount;
            Int32 counter;
            __DXFReader_SinkHelper spTempHelper;

            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    helperCount = m_aEventSinkHelpers.Count;
                    for (counter = 0; counter < helperCount; counter++)
                    {
                        spTempHelper = (__DXFReader_SinkHelper)m_aEventSinkHelpers[counter];
                        if (spTempHelper.m_DblClickDelegate != null && spTempHelper.m_DblClickDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(counter);
                            m_ConnectionPoint.Unadvise(spTempHelper.m_dwCookie);
                            // The decision uses the count taken before RemoveAt, so 1 here means
                            // the list has just become empty.
                            if (helperCount == 1)
                            {
                                // last track released, release it
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Adds a KeyDown subscription; the new helper's only delegate is m_KeyDownDelegate.
        /// </summary>
        public void add_KeyDown(__DXFReader_KeyDownEventHandler handler)
        {
            __DXFReader_SinkHelper newSinkHelper;
            Int32 cookie;

            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();

                newSinkHelper = new __DXFReader_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(newSinkHelper, out cookie);
                newSinkHelper.m_dwCookie = cookie;
                // Set after Advise succeeds, so the stored handler always belongs to a helper
                // whose cookie was issued.
                newSinkHelper.m_KeyDownDelegate = handler;
                m_aEventSinkHelpers.Add(newSinkHelper);
            }
        }
        /// <summary>
        /// No-op for an unknown handler or a released provider; otherwise it removes and unadvises
        /// exactly one KeyDown helper.
        /// </summary>
        public void remove_KeyDown(__DXFReader_KeyDownEventHandler handler)
        {
            Int32 helperCount;
            Int32 counter;
            __DXFReader_SinkHelper spTempHelper;

            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    helperCount = m_aEventSinkHelpers.Count;
                    for (counter = 0; counter < helperCount; counter++)
                    {
                        spTempHelper = (__DXFReader_SinkHelper)m_aEventSinkHelpers[counter];
                        // Comparison is by Delegate.Equals, not by reference, so an equivalent
                        // delegate instance passed here still finds the helper.
                        if (spTempHelper.m_KeyDownDelegate != null && spTempHelper.m_KeyDownDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(counter);
                            m_ConnectionPoint.Unadvise(spTempHelper.m_dwCookie);
                            if (helperCount == 1)
                            {
                                // last track released, release it
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Adds a KeyPress subscription with the same lazy Init, Advise and list-append steps as
        /// the other add_ methods.
        /// </summary>
        public void add_KeyPress(__DXFReader_KeyPressEventHandler handler)
        {
            __DXFReader_SinkHelper newSinkHelper;
            Int32 cookie;

            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();

                newSinkHelper = new __DXFReader_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(newSinkHelper, out cookie);
                newSinkHelper.m_dwCookie = cookie;
                newSinkHelper.m_KeyPressDelegate = handler;
                // Appending under the lock keeps the list and the set of live Advise cookies in
                // step with each other.
                m_aEventSinkHelpers.Add(newSinkHelper);
            }
        }
        /// <summary>
        /// Removes the earliest KeyPress helper whose delegate equals handler, then ends the
        /// search.
        /// </summary>
        public void remove_KeyPress(__DXFReader_KeyPressEventHandler handler)
        {
            Int32 helperCount;
            Int32 counter;
            __DXFReader_SinkHelper spTempHelper;

            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    helperCount = m_aEventSinkHelpers.Count;
                    for (counter = 0; counter < helperCount; counter++)
                    {
                        spTempHelper = (__DXFReader_SinkHelper)m_aEventSinkHelpers[counter];
                        if (spTempHelper.m_KeyPressDelegate != null && spTempHelper.m_KeyPressDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(counter);
                            m_ConnectionPoint.Unadvise(spTempHelper.m_dwCookie);
                            // Releasing here, and only here, ties the lifetime of the COM
                            // connection point to the presence of at least one helper of any kind.
                            if (helperCount == 1)
                            {
                                // last track released, release it
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Adds a KeyUp subscription; each call adds one more entry to the shared list regardless
        /// of duplicates.
        /// </summary>
        public void add_KeyUp(__DXFReader_KeyUpEventHandler handler)
        {
            __DXFReader_SinkHelper newSinkHelper;
            Int32 cookie;

            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();

                newSinkHelper = new __DXFReader_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(newSinkHelper, out cookie);
                newSinkHelper.m_dwCookie = cookie;
                // Only m_KeyUpDelegate is assigned, which lets remove_KeyUp pick this helper out
                // by that field alone.
                newSinkHelper.m_KeyUpDelegate = handler;
                m_aEventSinkHelpers.Add(newSinkHelper);
            }
        }
        /// <summary>
        /// Locks the same object as every add_ method, so removal cannot overlap a concurrent Init
        /// or Advise.
        /// </summary>
        public void remove_KeyUp(__DXFReader_KeyUpEventHandler handler)
        {
            Int32 helperCount;
            Int32 counter;
            __DXFReader_SinkHelper spTempHelper;

            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    helperCount = m_aEventSinkHelpers.Count;
                    for (counter = 0; counter < helperCount; counter++)
                    {
                        spTempHelper = (__DXFReader_SinkHelper)m_aEventSinkHelpers[counter];
                        // Skips helpers belonging to other events, whose m_KeyUpDelegate is null.
                        if (spTempHelper.m_KeyUpDelegate != null && spTempHelper.m_KeyUpDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(counter);
                            m_ConnectionPoint.Unadvise(spTempHelper.m_dwCookie);
                            if (helperCount == 1)
                            {
                                // last track released, release it
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Adds an Error subscription on its own helper and Advise connection, following the same
        /// order of steps as the other add_ methods.
        /// </summary>
        public void add_Error(__DXFReader_ErrorEventHandler handler)
        {
            __DXFReader_SinkHelper newSinkHelper;
            Int32 cookie;

            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();

                newSinkHelper = new __DXFReader_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(newSinkHelper, out cookie);
                newSinkHelper.m_dwCookie = cookie;
                // Stores the Error handler; the matching remove_Error finds this helper by this
                // field and unadvises it with the cookie above.
                newSinkHelper.m_ErrorDelegate = handler;
                m_aEventSinkHelpers.Add(newSinkHelper);
            }
        }
        /// <summary>
        /// Detaches one Error handler; when it was the only helper of any kind, the connection
        /// point is released as well.
        /// </summary>
        public void remove_Error(__DXFReader_ErrorEventHandler handler)
        {
            Int32 helperCount;
            Int32 counter;
            __DXFReader_SinkHelper spTempHelper;

            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    helperCount = m_aEventSinkHelpers.Count;
                    for (counter = 0; counter < helperCount; counter++)
                    {
                        spTempHelper = (__DXFReader_SinkHelper)m_aEventSinkHelpers[counter];
                        if (spTempHelper.m_ErrorDelegate != null && spTempHelper.m_ErrorDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(counter);
                            m_ConnectionPoint.Unadvise(spTempHelper.m_dwCookie);
                            // With helpers for other events still listed, helperCount exceeds 1
                            // and the connection point is kept.
                            if (helperCount == 1)
                            {
                                // last track released, release it
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Adds a RegenStatus subscription; the helper keeps the shared connection point alive
        /// until it is removed.
        /// </summary>
        public void add_RegenStatus(__DXFReader_RegenStatusEventHandler handler)
        {
            __DXFReader_SinkHelper newSinkHelper;
            Int32 cookie;

            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();

                newSinkHelper = new __DXFReader_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(newSinkHelper, out cookie);
                newSinkHelper.m_dwCookie = cookie;
                // Only m_RegenStatusDelegate is set on this helper, marking it as a RegenStatus
                // subscription for the remove_ search.
                newSinkHelper.m_RegenStatusDelegate = handler;
                m_aEventSinkHelpers.Add(newSinkHelper);
            }
        }
        /// <summary>
        /// Removes the first RegenStatus helper with an equal delegate and unadvises it by its
        /// cookie.
        /// </summary>
        public void remove_RegenStatus(__DXFReader_RegenStatusEventHandler handler)
        {
            Int32 helperCount;
            Int32 counter;
            __DXFReader_SinkHelper spTempHelper;

            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    helperCount = m_aEventSinkHelpers.Count;
                    for (counter = 0; counter < helperCount; counter++)
                    {
                        spTempHelper = (__DXFReader_SinkHelper)m_aEventSinkHelpers[counter];
                        // Null-checked first so that Equals is never called on an unset field from
                        // a helper of another event.
                        if (spTempHelper.m_RegenStatusDelegate != null && spTempHelper.m_RegenStatusDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(counter);
                            m_ConnectionPoint.Unadvise(spTempHelper.m_dwCookie);
                            if (helperCount == 1)
                            {
                                // last track released, release it
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Adds a PlotStatus subscription with the same lazy initialization and one Advise
        /// connection per handler.
        /// </summary>
        public void add_PlotStatus(__DXFReader_PlotStatusEventHandler handler)
        {
            __DXFReader_SinkHelper newSinkHelper;
            Int32 cookie;

            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();

                newSinkHelper = new __DXFReader_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(newSinkHelper, out cookie);
                newSinkHelper.m_dwCookie = cookie;
                // The PlotStatus handler lives only on this helper, which the shared list keeps
                // reachable until remove_PlotStatus takes it out.
                newSinkHelper.m_PlotStatusDelegate = handler;
                m_aEventSinkHelpers.Add(newSinkHelper);
            }
        }
        /// <summary>
        /// Detaches one PlotStatus handler. Calling it again after the last helper was released
        /// returns at the null list check.
        /// </summary>
        public void remove_PlotStatus(__DXFReader_PlotStatusEventHandler handler)
        {
            Int32 helperCount;
            Int32 counter;
            __DXFReader_SinkHelper spTempHelper;

            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    helperCount = m_aEventSinkHelpers.Count;
                    for (counter = 0; counter < helperCount; counter++)
                    {
                        spTempHelper = (__DXFReader_SinkHelper)m_aEventSinkHelpers[counter];
                        if (spTempHelper.m_PlotStatusDelegate != null && spTempHelper.m_PlotStatusDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(counter);
                            m_ConnectionPoint.Unadvise(spTempHelper.m_dwCookie);
                            // Example: one PlotStatus helper left alone in the list gives
                            // helperCount 1, so the connection point is released and both fields
                            // are nulled.
                            if (helperCount == 1)
                            {
                                // last track released, release it
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Adds a WriteStatus subscription; the new helper is advised before it is appended to the
        /// list.
        /// </summary>
        public void add_WriteStatus(__DXFReader_WriteStatusEventHandler handler)
        {
            __DXFReader_SinkHelper newSinkHelper;
            Int32 cookie;

            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();

                newSinkHelper = new __DXFReader_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(newSinkHelper, out cookie);
                newSinkHelper.m_dwCookie = cookie;
                // Marks this helper as a WriteStatus subscription by setting only
                // m_WriteStatusDelegate.
                newSinkHelper.m_WriteStatusDelegate = handler;
                m_aEventSinkHelpers.Add(newSinkHelper);
            }
        }
        /// <summary>
        /// Finds the first WriteStatus helper with an equal delegate, removes it and unadvises it.
        /// </summary>
        public void remove_WriteStatus(__DXFReader_WriteStatusEventHandler handler)
        {
            Int32 helperCount;
            Int32 counter;
            __DXFReader_SinkHelper spTempHelper;

            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    helperCount = m_aEventSinkHelpers.Count;
                    for (counter = 0; counter < helperCount; counter++)
                    {
                        spTempHelper = (__DXFReader_SinkHelper)m_aEventSinkHelpers[counter];
                        // Helpers for other events fail the null check and are skipped.
                        if (spTempHelper.m_WriteStatusDelegate != null && spTempHelper.m_WriteStatusDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(counter);
                            m_ConnectionPoint.Unadvise(spTempHelper.m_dwCookie);
                            if (helperCount == 1)
                            {
                                // last track released, release it
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Adds a ReadStatus subscription; like every add_ method it first ensures the connection
        /// point and list exist via Init.
        /// </summary>
        public void add_ReadStatus(__DXFReader_ReadStatusEventHandler handler)
        {
            __DXFReader_SinkHelper newSinkHelper;
            Int32 cookie;

            lock(this)
            {
                if (m_ConnectionPoint == null)
                    Init();

                newSinkHelper = new __DXFReader_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(newSinkHelper, out cookie);
                newSinkHelper.m_dwCookie = cookie;
                // Stores the ReadStatus handler next to the cookie, pairing the delegate with its
                // COM connection.
                newSinkHelper.m_ReadStatusDelegate = handler;
                m_aEventSinkHelpers.Add(newSinkHelper);
            }
        }
        /// <summary>
        /// Detaches one ReadStatus handler, releasing the shared connection point only if no helper
        /// of any kind remains.
        /// </summary>
        public void remove_ReadStatus(__DXFReader_ReadStatusEventHandler handler)
        {
            Int32 helperCount;
            Int32 counter;
            __DXFReader_SinkHelper spTempHelper;

            lock(this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    helperCount = m_aEventSinkHelpers.Count;
                    for (counter = 0; counter < helperCount; counter++)
                    {
                        spTempHelper = (__DXFReader_SinkHelper)m_aEventSinkHelpers[counter];
                        if (spTempHelper.m_ReadStatusDelegate != null && spTempHelper.m_ReadStatusDelegate.Equals(handler))
                        {
                            m_aEventSinkHelpers.RemoveAt(counter);
                            m_ConnectionPoint.Unadvise(spTempHelper.m_dwCookie);
                            // The same last-helper test as the other remove_ methods, based on the
                            // count of the shared list before removal.
                            if (helperCount == 1)
                            {
                                // last track released, release it
                                System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Runs this type's Finalize through reflection, so its cleanup happens now rather than at
        /// garbage collection; SuppressFinalize then keeps the collector from running it again.
        /// GetMethod with NonPublic | Instance also finds a protected Finalize inherited from
        /// Object.
        /// </summary>
        public void Dispose()
        {
            GetType().GetMethod("Finalize", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(this, null);
            GC.SuppressFinalize(this);
        }
    }
}
