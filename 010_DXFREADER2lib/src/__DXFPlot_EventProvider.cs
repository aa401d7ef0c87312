/*
 * Connects managed handlers for the Click, DblClick, KeyDown, KeyPress, KeyUp, MouseDown,
 * MouseMove and MouseUp events to a COM object's connection point. The constructor only stores the
 * container. Init creates the connection point and the sink list lazily, on the first add call.
 * Each add call advises a fresh sink that carries one delegate and its cookie. Each remove call
 * finds the first sink holding an equal delegate and unadvises it; once the last sink is gone it
 * releases the connection point, so the next add starts over. Every add and remove method locks on
 * the instance, and all event kinds share one sink list.
 */
namespace DXFREADER2lib {
    using System;
    using System.Runtime.InteropServices;
    using System.Collections;
    
    
    internal sealed partial class __DXFPlot_EventProvider : IDisposable {
        
        /// <summary>
        /// Looks up the connection point for the event interface identified by the GUID below and
        /// starts an empty sink list. Callers hold the instance lock, and it runs only while
        /// m_ConnectionPoint is null, so it replaces whatever list was there before.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint TempConnectionPoint;
            // Sixteen-byte identifier of the outgoing event interface, passed by reference to
            // FindConnectionPoint.
            System.Guid TempGUID= new Guid(new byte[] { 0x28, 0xCB, 0x35, 0x60, 0x51, 0x5B, 0x4F, 0x47, 0xBE, 0x34, 0xE, 0x58, 0x1F, 0xFA, 0x4B, 0xE5 });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref TempGUID, out TempConnectionPoint);
            this.m_ConnectionPoint = ((System.Runtime.InteropServices.ComTypes.IConnectionPoint)(TempConnectionPoint));
            // A new list is made on each initialization. The remove methods set it back to null
            // together with the connection point, which keeps the two fields in step.
            this.m_aEventSinkHelpers = new ArrayList();
        }
        
        /// <summary>
        /// Subscribes one Click handler by advising a new sink that holds only this delegate.
        /// Adding the same handler twice creates two sinks and two connections, so it has to be
        /// removed twice.
        /// </summary>
        public void add_Click(__DXFPlot_ClickEventHandler handler) {
            __DXFPlot_SinkHelper EventSink_Temp;
            int cookie=0;
            bool lockTaken = false;
            try {
                // The lockTaken flag lets the finally block release the monitor only if Enter
                // actually acquired it, even when an exception interrupts Enter.
                System.Threading.Monitor.Enter(this, ref lockTaken);
                // A null connection point means nothing has been subscribed yet or the last sink
                // was removed, so the connection is set up again before advising.
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                EventSink_Temp = new __DXFPlot_SinkHelper();
                // Advise registers the sink with the COM source and returns a cookie naming this
                // connection. If it throws, nothing is added to the list.
                this.m_ConnectionPoint.Advise(EventSink_Temp, out cookie);
                // The cookie is kept on the sink because Unadvise needs it when this handler is
                // removed.
                EventSink_Temp.m_dwCookie = cookie;
                EventSink_Temp.m_ClickDelegate = handler;
                // The list keeps the sink reachable and lets the remove methods find it by its
                // delegate.
                this.m_aEventSinkHelpers.Add(EventSink_Temp);
            }
            finally {
                if (lockTaken) System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes the first sink whose Click delegate equals the handler. Delegate equality
        /// compares target and method, so a separately created delegate for the same method and
        /// target also matches. Unknown handlers, and calls made before any add, do nothing.
        /// </summary>
        public void remove_Click(__DXFPlot_ClickEventHandler handler) {
            int i=0;
            int count=0;
            __DXFPlot_SinkHelper helper;
            bool lockTaken = false;
            try {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                // The list is null before the first add and after the last sink has been removed.
                if (!((this.m_aEventSinkHelpers == null))) {
                    // count is read before any removal and includes sinks for every event kind,
                    // since they all share this list.
                    count = this.m_aEventSinkHelpers.Count;
                    for (
                    ; (i < count); i = (i + 1)) {
                        helper = ((__DXFPlot_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        // Sinks registered for other events have a null Click delegate and are
                        // skipped.
                        if ((((helper.m_ClickDelegate != null) 
                                    && helper.m_ClickDelegate.Equals(handler)) 
                                    == true)) {
                            // The sink leaves the list first and is then disconnected from the
                            // source with its stored cookie.
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // If other sinks were in the list, the connection point stays open for
                            // them. Example: one Click sink and one KeyUp sink give count 2, so
                            // removing the Click sink keeps the connection and the KeyUp sink
                            // still receives events.
                            if ((count > 1)) {
                                break;
                            }
                            // This was the only sink, so the COM reference to the connection point
                            // is released and both fields are cleared. The next add call will run
                            // Init again.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                if (lockTaken) System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Same steps as add_Click, but only the DblClick field of the new sink is set, so the sink
        /// carries just this handler.
        /// </summary>
        public void add_DblClick(__DXFPlot_DblClickEventHandler handler) {
            __DXFPlot_SinkHelper EventSink_Temp;
            int cookie=0;
            bool lockTaken = false;
            try {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                EventSink_Temp = new __DXFPlot_SinkHelper();
                // The cookie is tied to this one sink, so each DblClick subscription is a separate
                // connection on the source.
                this.m_ConnectionPoint.Advise(EventSink_Temp, out cookie);
                EventSink_Temp.m_dwCookie = cookie;
                EventSink_Temp.m_DblClickDelegate = handler;
                this.m_aEventSinkHelpers.Add(EventSink_Temp);
            }
            finally {
                if (lockTaken) System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Mirrors remove_Click, matching on the DblClick field. The loop stops at the first match,
        /// so each duplicate of one handler needs its own call.
        /// </summary>
        public void remove_DblClick(__DXFPlot_DblClickEventHandler handler) {
            int i=0;
            int count=0;
            __DXFPlot_SinkHelper helper;
            bool lockTaken = false;
            try {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (!((this.m_aEventSinkHelpers == null))) {
                    count = this.m_aEventSinkHelpers.Count;
                    for (
                    ; (i < count); i = (i + 1)) {
                        helper = ((__DXFPlot_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if ((((helper.m_DblClickDelegate != null) 
                                    && helper.m_DblClickDelegate.Equals(handler)) 
                                    == true)) {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // A count above one means at least one sink of some kind remains in
                            // the list after this removal.
                            if ((count > 1)) {
                                break;
                            }
                            // Reached only when the removed sink was the last one of any kind in
                            // the list.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                if (lockTaken) System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Advises a separate sink for each KeyDown handler, with the same lazy Init and instance
        /// locking as the other add methods.
        /// </summary>
        public void add_KeyDown(__DXFPlot_KeyDownEventHandler handler) {
            __DXFPlot_SinkHelper EventSink_Temp;
            int cookie=0;
            bool lockTaken = false;
            try {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                EventSink_Temp = new __DXFPlot_SinkHelper();
                this.m_ConnectionPoint.Advise(EventSink_Temp, out cookie);
                EventSink_Temp.m_dwCookie = cookie;
                // Only the KeyDown slot is filled. The sink's other delegate fields stay as the
                // sink was created.
                EventSink_Temp.m_KeyDownDelegate = handler;
                this.m_aEventSinkHelpers.Add(EventSink_Temp);
            }
            finally {
                if (lockTaken) System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes the first sink with an equal KeyDown delegate, following the same
        /// keep-or-release rule as remove_Click.
        /// </summary>
        public void remove_KeyDown(__DXFPlot_KeyDownEventHandler handler) {
            int i=0;
            int count=0;
            __DXFPlot_SinkHelper helper;
            bool lockTaken = false;
            try {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (!((this.m_aEventSinkHelpers == null))) {
                    count = this.m_aEventSinkHelpers.Count;
                    for (
                    ; (i < count); i = (i + 1)) {
                        helper = ((__DXFPlot_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if ((((helper.m_KeyDownDelegate != null) 
                                    && helper.m_KeyDownDelegate.Equals(handler)) 
                                    == true)) {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // Other sinks still depend on the shared connection point, so it is
                            // left open.
                            if ((count > 1)) {
                                break;
                            }
                            // Releasing and nulling the fields together leaves a consistent
                            // unconnected state that the null checks in the add and remove methods
                            // rely on.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                if (lockTaken) System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Registers a KeyPress handler. The cookie is stored on the sink before the sink is added
        /// to the shared list.
        /// </summary>
        public void add_KeyPress(__DXFPlot_KeyPressEventHandler handler) {
            __DXFPlot_SinkHelper EventSink_Temp;
            int cookie=0;
            bool lockTaken = false;
            try {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                EventSink_Temp = new __DXFPlot_SinkHelper();
                this.m_ConnectionPoint.Advise(EventSink_Temp, out cookie);
                EventSink_Temp.m_dwCookie = cookie;
                EventSink_Temp.m_KeyPressDelegate = handler;
                this.m_aEventSinkHelpers.Add(EventSink_Temp);
            }
            finally {
                if (lockTaken) System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Reverses add_KeyPress for the first sink whose KeyPress delegate equals the handler.
        /// Nothing happens if no sink matches.
        /// </summary>
        public void remove_KeyPress(__DXFPlot_KeyPressEventHandler handler) {
            int i=0;
            int count=0;
            __DXFPlot_SinkHelper helper;
            bool lockTaken = false;
            try {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (!((this.m_aEventSinkHelpers == null))) {
                    count = this.m_aEventSinkHelpers.Count;
                    for (
                    ; (i < count); i = (i + 1)) {
                        helper = ((__DXFPlot_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if ((((helper.m_KeyPressDelegate != null) 
                                    && helper.m_KeyPressDelegate.Equals(handler)) 
                                    == true)) {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // With count 1 this test fails, because the sink just removed was the
                            // only one, and the connection is torn down below.
                            if ((count > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                if (lockTaken) System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes a KeyUp handler through its own advised sink. The lock keeps Init and the
        /// list update from interleaving with other add or remove calls.
        /// </summary>
        public void add_KeyUp(__DXFPlot_KeyUpEventHandler handler) {
            __DXFPlot_SinkHelper EventSink_Temp;
            int cookie=0;
            bool lockTaken = false;
            try {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                EventSink_Temp = new __DXFPlot_SinkHelper();
                this.m_ConnectionPoint.Advise(EventSink_Temp, out cookie);
                EventSink_Temp.m_dwCookie = cookie;
                EventSink_Temp.m_KeyUpDelegate = handler;
                this.m_aEventSinkHelpers.Add(EventSink_Temp);
            }
            finally {
                if (lockTaken) System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Finds and disconnects the first sink holding an equal KeyUp delegate. Sinks for other
        /// events are left untouched.
        /// </summary>
        public void remove_KeyUp(__DXFPlot_KeyUpEventHandler handler) {
            int i=0;
            int count=0;
            __DXFPlot_SinkHelper helper;
            bool lockTaken = false;
            try {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (!((this.m_aEventSinkHelpers == null))) {
                    count = this.m_aEventSinkHelpers.Count;
                    for (
                    ; (i < count); i = (i + 1)) {
                        helper = ((__DXFPlot_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if ((((helper.m_KeyUpDelegate != null) 
                                    && helper.m_KeyUpDelegate.Equals(handler)) 
                                    == true)) {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count > 1)) {
                                break;
                            }
                            // The connection point is released only here, never while other sinks
                            // remain.
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                if (lockTaken) System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Registers a MouseDown handler on a fresh sink with its own cookie, initializing the
        /// connection first if needed.
        /// </summary>
        public void add_MouseDown(__DXFPlot_MouseDownEventHandler handler) {
            __DXFPlot_SinkHelper EventSink_Temp;
            int cookie=0;
            bool lockTaken = false;
            try {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                EventSink_Temp = new __DXFPlot_SinkHelper();
                this.m_ConnectionPoint.Advise(EventSink_Temp, out cookie);
                EventSink_Temp.m_dwCookie = cookie;
                EventSink_Temp.m_MouseDownDelegate = handler;
                this.m_aEventSinkHelpers.Add(EventSink_Temp);
            }
            finally {
                if (lockTaken) System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes the first sink whose MouseDown delegate equals the handler, then keeps or
        /// releases the connection point by the count taken before the removal.
        /// </summary>
        public void remove_MouseDown(__DXFPlot_MouseDownEventHandler handler) {
            int i=0;
            int count=0;
            __DXFPlot_SinkHelper helper;
            bool lockTaken = false;
            try {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (!((this.m_aEventSinkHelpers == null))) {
                    count = this.m_aEventSinkHelpers.Count;
                    for (
                    ; (i < count); i = (i + 1)) {
                        helper = ((__DXFPlot_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if ((((helper.m_MouseDownDelegate != null) 
                                    && helper.m_MouseDownDelegate.Equals(handler)) 
                                    == true)) {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                if (lockTaken) System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Registers a MouseMove handler. The steps and ordering match the other add methods.
        /// </summary>
        public void add_MouseMove(__DXFPlot_MouseMoveEventHandler handler) {
            __DXFPlot_SinkHelper EventSink_Temp;
            int cookie=0;
            bool lockTaken = false;
            try {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                EventSink_Temp = new __DXFPlot_SinkHelper();
                this.m_ConnectionPoint.Advise(EventSink_Temp, out cookie);
                EventSink_Temp.m_dwCookie = cookie;
                EventSink_Temp.m_MouseMoveDelegate = handler;
                this.m_aEventSinkHelpers.Add(EventSink_Temp);
            }
            finally {
                if (lockTaken) System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one MouseMove subscription. A null list means there is nothing to remove.
        /// </summary>
        public void remove_MouseMove(__DXFPlot_MouseMoveEventHandler handler) {
            int i=0;
            int count=0;
            __DXFPlot_SinkHelper helper;
            bool lockTaken = false;
            try {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (!((this.m_aEventSinkHelpers == null))) {
                    count = this.m_aEventSinkHelpers.Count;
                    for (
                    ; (i < count); i = (i + 1)) {
                        helper = ((__DXFPlot_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if ((((helper.m_MouseMoveDelegate != null) 
                                    && helper.m_MouseMoveDelegate.Equals(handler)) 
                                    == true)) {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                if (lockTaken) System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Registers a MouseUp handler on a new sink advised to the same connection point as every
        /// other sink.
        /// </summary>
        public void add_MouseUp(__DXFPlot_MouseUpEventHandler handler) {
            __DXFPlot_SinkHelper EventSink_Temp;
            int cookie=0;
            bool lockTaken = false;
            try {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if ((this.m_ConnectionPoint == null)) {
                    this.Init();
                }
                EventSink_Temp = new __DXFPlot_SinkHelper();
                this.m_ConnectionPoint.Advise(EventSink_Temp, out cookie);
                EventSink_Temp.m_dwCookie = cookie;
                EventSink_Temp.m_MouseUpDelegate = handler;
                this.m_aEventSinkHelpers.Add(EventSink_Temp);
            }
            finally {
                if (lockTaken) System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one MouseUp subscription. When it was the last sink of any kind, the connection
        /// point is released so a later add reconnects.
        /// </summary>
        public void remove_MouseUp(__DXFPlot_MouseUpEventHandler handler) {
            int i=0;
            int count=0;
            __DXFPlot_SinkHelper helper;
            bool lockTaken = false;
            try {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (!((this.m_aEventSinkHelpers == null))) {
                    count = this.m_aEventSinkHelpers.Count;
                    for (
                    ; (i < count); i = (i + 1)) {
                        helper = ((__DXFPlot_SinkHelper)(this.m_aEventSinkHelpers[i]));
                        if ((((helper.m_MouseUpDelegate != null) 
                                    && helper.m_MouseUpDelegate.Equals(handler)) 
                                    == true)) {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if ((count > 1)) {
                                break;
                            }
                            System.Runtime.InteropServices.Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                if (lockTaken) System.Threading.Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Stores the COM object as a connection point container without connecting yet. The cast
        /// throws InvalidCastException if the object does not provide that interface.
        /// </summary>
        public __DXFPlot_EventProvider(object container) {
            this.m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Runs the Finalize cleanup directly, then tells the runtime not to run the finalizer for
        /// this object again.
        /// </summary>
        public void Dispose() {
            Finalize();
            GC.SuppressFinalize(this);
        }
    }
}
