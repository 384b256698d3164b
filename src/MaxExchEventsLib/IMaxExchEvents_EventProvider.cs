/*
 * Adapts a COM object's outgoing event interface to .NET-style add and remove handler methods for
 * six events: Status, CurrentState, Progress, ProcessSiteInfo, OpenMessageBox and CloseMessageBox.
 * The constructor keeps the object as a connection point container, and the first add looks up the
 * connection point. Each add then creates its own sink helper, connects it with Advise and records
 * it in one list shared by all six events. Each remove finds the first helper holding an equal
 * delegate of its kind and disconnects it by its cookie; when that was the last helper, it
 * releases the connection point and clears the list so a later add starts over. All add and remove
 * calls lock on the provider instance, so they run one at a time.
 */
namespace MaxExchEventsLib
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Threading;

    internal sealed partial class IMaxExchEvents_EventProvider : IMaxExchEvents_Event, IDisposable {
        /// <summary>
        /// Set once by the constructor and kept for the object's lifetime, so the connection point
        /// can be looked up again after the last handler has been removed.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// One entry per successful add, across all six events. It is null until the first add and
        /// null again after the last remove, and remove methods treat null as nothing to remove.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null doubles as the not-connected flag: add methods call Init when it is null, and the
        /// last remove releases it and sets it back to null.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Called only from add methods, under the lock, when no connection point is held.
        /// </summary>
        private void Init() {
            Guid eventsInterfaceId = typeof(IMaxExchEvents).GUID;
            // The lookup uses the event interface's ID. If the container does not expose
            // that outgoing interface, the failing HRESULT surfaces as an exception and the fields
            // stay unchanged.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref eventsInterfaceId, out this.m_ConnectionPoint);
            // Reaching this line means the lookup succeeded, so creating the list only now keeps
            // it null after a failed lookup, in step with the null connection point.
            this.m_aEventSinkHelpers = new ArrayList();
        }
        //Adds a new event handler
        public void add_Status(IMaxExchEvents_StatusEventHandler eventDelegate) {
            // Locks on the instance itself; every add and remove takes this same lock, so list
            // changes and the null checks on the connection point never interleave.
            Monitor.Enter(this);
            try {
                // True on the first add and again after the last handler of any event was removed;
                // Init then reconnects from the kept container.
                if (this.m_ConnectionPoint == null) {
                    this.Init();
                }
                // A new helper per call: adding the same delegate twice yields two helpers with
                // two separate Advise connections, and two removes are needed to end both.
                IMaxExchEvents_SinkHelper eventSinkHelper = new IMaxExchEvents_SinkHelper();
                // If Advise throws, the helper never reaches the list, so every listed helper
                // holds a cookie from a successful Advise.
                // The cookie is kept so that remove can pass it to Unadvise and end this one
                // connection only.
                this.m_ConnectionPoint.Advise(eventSinkHelper, out eventSinkHelper.m_dwCookie);
                eventSinkHelper.m_StatusDelegate = eventDelegate;
                this.m_aEventSinkHelpers.Add(eventSinkHelper);
            } finally {
                Monitor.Exit(this);
            }
        }
        
        //Removes an event handler
        public void remove_Status(IMaxExchEvents_StatusEventHandler eventDelegate) {
            Monitor.Enter(this);
            try {
                if (this.m_aEventSinkHelpers != null) {
                    // The count is read once before the loop; that stays correct because the loop
                    // stops right after its single RemoveAt.
                    int eventSinkCount = this.m_aEventSinkHelpers.Count;
                    for (int eventSinkIndex = 0; eventSinkIndex < eventSinkCount; eventSinkIndex++) {
                        IMaxExchEvents_SinkHelper eventSinkHelper = (IMaxExchEvents_SinkHelper)this.m_aEventSinkHelpers[eventSinkIndex];
                        // Delegate equality compares target and method, so a separately created
                        // delegate for the same method and object still matches. The null test
                        // passes over helpers whose Status field was never set.
                        if (eventSinkHelper.m_StatusDelegate != null && eventSinkHelper.m_StatusDelegate.Equals(eventDelegate)) {
                            // Only the first match goes: with the same handler at indices 0 and 2,
                            // one call removes index 0 and leaves index 2 connected.
                            this.m_aEventSinkHelpers.RemoveAt(eventSinkIndex);
                            // The cookie saved by the matching add ends just this helper's
                            // connection; other helpers on the same connection point stay
                            // connected.
                            this.m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            // The count was taken before RemoveAt, so 1 means the list is now
                            // empty. Example: one Status and one Progress helper give a count of
                            // 2, so removing either keeps the connection point; removing the other
                            // afterward sees 1 and tears down.
                            if (eventSinkCount == 1) {
                                // Releasing the wrapper and nulling both fields makes the next
                                // add, for any event, run Init again.
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            // Stops after one removal; carrying on with the stale count would
                            // index one past the end of the shortened list.
                            break;
                        }
                    }
                }
            } finally {
                Monitor.Exit(this);
            }
        }
        
        //Adds a new event handler
        public void add_CurrentState(IMaxExchEvents_CurrentStateEventHandler eventDelegate) {
            Monitor.Enter(this);
            try {
                if (this.m_ConnectionPoint == null) {
                    this.Init();
                }
                IMaxExchEvents_SinkHelper eventSinkHelper = new IMaxExchEvents_SinkHelper();
                // Uses the one connection point shared by every event kind, so a CurrentState add
                // after a Status add skips Init and only advises a new helper.
                this.m_ConnectionPoint.Advise(eventSinkHelper, out eventSinkHelper.m_dwCookie);
                eventSinkHelper.m_CurrentStateDelegate = eventDelegate;
                this.m_aEventSinkHelpers.Add(eventSinkHelper);
            } finally {
                Monitor.Exit(this);
            }
        }
        
        //Removes an event handler
        public void remove_CurrentState(IMaxExchEvents_CurrentStateEventHandler eventDelegate) {
            Monitor.Enter(this);
            try {
                if (this.m_aEventSinkHelpers != null) {
                    int eventSinkCount = this.m_aEventSinkHelpers.Count;
                    for (int eventSinkIndex = 0; eventSinkIndex < eventSinkCount; eventSinkIndex++) {
                        IMaxExchEvents_SinkHelper eventSinkHelper = (IMaxExchEvents_SinkHelper)this.m_aEventSinkHelpers[eventSinkIndex];
                        if (eventSinkHelper.m_CurrentStateDelegate != null && eventSinkHelper.m_CurrentStateDelegate.Equals(eventDelegate)) {
                            this.m_aEventSinkHelpers.RemoveAt(eventSinkIndex);
                            this.m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            // Teardown depends on the size of the whole list, not on how many
                            // CurrentState handlers remain: with one CurrentState and one Status
                            // helper, this removal leaves the connection open for the Status
                            // helper.
                            if (eventSinkCount == 1) {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            } finally {
                Monitor.Exit(this);
            }
        }
        
        //Adds a new event handler
        public void add_Progress(IMaxExchEvents_ProgressEventHandler eventDelegate) {
            Monitor.Enter(this);
            try {
                if (this.m_ConnectionPoint == null) {
                    this.Init();
                }
                IMaxExchEvents_SinkHelper eventSinkHelper = new IMaxExchEvents_SinkHelper();
                // A Progress handler gets its own Advise connection and cookie, just as handlers
                // of the other events do; two Progress handlers mean two connections.
                this.m_ConnectionPoint.Advise(eventSinkHelper, out eventSinkHelper.m_dwCookie);
                eventSinkHelper.m_ProgressDelegate = eventDelegate;
                this.m_aEventSinkHelpers.Add(eventSinkHelper);
            } finally {
                Monitor.Exit(this);
            }
        }
        
        //Removes an event handler
        public void remove_Progress(IMaxExchEvents_ProgressEventHandler eventDelegate) {
            Monitor.Enter(this);
            try {
                if (this.m_aEventSinkHelpers != null) {
                    int eventSinkCount = this.m_aEventSinkHelpers.Count;
                    for (int eventSinkIndex = 0; eventSinkIndex < eventSinkCount; eventSinkIndex++) {
                        IMaxExchEvents_SinkHelper eventSinkHelper = (IMaxExchEvents_SinkHelper)this.m_aEventSinkHelpers[eventSinkIndex];
                        // Helpers for other events have this field unset and are skipped, so a
                        // Progress removal can never unadvise a Status or CurrentState connection.
                        if (eventSinkHelper.m_ProgressDelegate != null && eventSinkHelper.m_ProgressDelegate.Equals(eventDelegate)) {
                            this.m_aEventSinkHelpers.RemoveAt(eventSinkIndex);
                            this.m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            if (eventSinkCount == 1) {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            } finally {
                Monitor.Exit(this);
            }
        }
        
        //Adds a new event handler
        public void add_ProcessSiteInfo(IMaxExchEvents_ProcessSiteInfoEventHandler eventDelegate) {
            Monitor.Enter(this);
            try {
                // If removing another event's last handler released the connection point, this
                // check reconnects before the new helper is advised.
                if (this.m_ConnectionPoint == null) {
                    this.Init();
                }
                IMaxExchEvents_SinkHelper eventSinkHelper = new IMaxExchEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(eventSinkHelper, out eventSinkHelper.m_dwCookie);
                eventSinkHelper.m_ProcessSiteInfoDelegate = eventDelegate;
                this.m_aEventSinkHelpers.Add(eventSinkHelper);
            } finally {
                Monitor.Exit(this);
            }
        }
        
        //Removes an event handler
        public void remove_ProcessSiteInfo(IMaxExchEvents_ProcessSiteInfoEventHandler eventDelegate) {
            Monitor.Enter(this);
            try {
                if (this.m_aEventSinkHelpers != null) {
                    int eventSinkCount = this.m_aEventSinkHelpers.Count;
                    for (int eventSinkIndex = 0; eventSinkIndex < eventSinkCount; eventSinkIndex++) {
                        IMaxExchEvents_SinkHelper eventSinkHelper = (IMaxExchEvents_SinkHelper)this.m_aEventSinkHelpers[eventSinkIndex];
                        if (eventSinkHelper.m_ProcessSiteInfoDelegate != null && eventSinkHelper.m_ProcessSiteInfoDelegate.Equals(eventDelegate)) {
                            this.m_aEventSinkHelpers.RemoveAt(eventSinkIndex);
                            this.m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            // Reached only when this helper was the sole entry, whichever event it
                            // served; the provider then returns to the state it had right after
                            // construction.
                            if (eventSinkCount == 1) {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            } finally {
                Monitor.Exit(this);
            }
        }
        
        //Adds a new event handler
        public void add_OpenMessageBox(IMaxExchEvents_OpenMessageBoxEventHandler eventDelegate) {
            Monitor.Enter(this);
            try {
                if (this.m_ConnectionPoint == null) {
                    this.Init();
                }
                IMaxExchEvents_SinkHelper eventSinkHelper = new IMaxExchEvents_SinkHelper();
                // If Advise fails here, the exception leaves the method after the finally block
                // releases the lock, and the list keeps only helpers that did connect.
                this.m_ConnectionPoint.Advise(eventSinkHelper, out eventSinkHelper.m_dwCookie);
                eventSinkHelper.m_OpenMessageBoxDelegate = eventDelegate;
                this.m_aEventSinkHelpers.Add(eventSinkHelper);
            } finally {
                Monitor.Exit(this);
            }
        }
        
        //Removes an event handler
        public void remove_OpenMessageBox(IMaxExchEvents_OpenMessageBoxEventHandler eventDelegate) {
            Monitor.Enter(this);
            try {
                if (this.m_aEventSinkHelpers != null) {
                    int eventSinkCount = this.m_aEventSinkHelpers.Count;
                    for (int eventSinkIndex = 0; eventSinkIndex < eventSinkCount; eventSinkIndex++) {
                        IMaxExchEvents_SinkHelper eventSinkHelper = (IMaxExchEvents_SinkHelper)this.m_aEventSinkHelpers[eventSinkIndex];
                        // With two OpenMessageBox handlers A and B added in that order, removing B
                        // scans past A at index 0 and removes index 1.
                        if (eventSinkHelper.m_OpenMessageBoxDelegate != null && eventSinkHelper.m_OpenMessageBoxDelegate.Equals(eventDelegate)) {
                            this.m_aEventSinkHelpers.RemoveAt(eventSinkIndex);
                            this.m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            if (eventSinkCount == 1) {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            } finally {
                Monitor.Exit(this);
            }
        }
        
        //Adds a new event handler
        public void add_CloseMessageBox(IMaxExchEvents_CloseMessageBoxEventHandler eventDelegate) {
            Monitor.Enter(this);
            try {
                if (this.m_ConnectionPoint == null) {
                    this.Init();
                }
                IMaxExchEvents_SinkHelper eventSinkHelper = new IMaxExchEvents_SinkHelper();
                // The cookie is written into the helper by Advise before the delegate is stored,
                // so every listed helper carries the cookie its remove will need.
                this.m_ConnectionPoint.Advise(eventSinkHelper, out eventSinkHelper.m_dwCookie);
                eventSinkHelper.m_CloseMessageBoxDelegate = eventDelegate;
                this.m_aEventSinkHelpers.Add(eventSinkHelper);
            } finally {
                Monitor.Exit(this);
            }
        }
        
        //Removes an event handler
        public void remove_CloseMessageBox(IMaxExchEvents_CloseMessageBoxEventHandler eventDelegate) {
            Monitor.Enter(this);
            try {
                if (this.m_aEventSinkHelpers != null) {
                    int eventSinkCount = this.m_aEventSinkHelpers.Count;
                    for (int eventSinkIndex = 0; eventSinkIndex < eventSinkCount; eventSinkIndex++) {
                        IMaxExchEvents_SinkHelper eventSinkHelper = (IMaxExchEvents_SinkHelper)this.m_aEventSinkHelpers[eventSinkIndex];
                        if (eventSinkHelper.m_CloseMessageBoxDelegate != null && eventSinkHelper.m_CloseMessageBoxDelegate.Equals(eventDelegate)) {
                            this.m_aEventSinkHelpers.RemoveAt(eventSinkIndex);
                            // Unadvise follows RemoveAt; if it throws, the helper is already out
                            // of the list and the lock is still released by the finally block.
                            this.m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
                            if (eventSinkCount == 1) {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            } finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// The cast throws InvalidCastException when the object does not implement
        /// IConnectionPointContainer. No connection is made here; that waits for the first add.
        /// </summary>
        public IMaxExchEvents_EventProvider(object objectWithEvents) {
            this.m_ConnectionPointContainer = (IConnectionPointContainer)objectWithEvents;
        }
        
        public void Dispose() {
            this.Finalize();
            // With Finalize already called directly above, SuppressFinalize keeps the garbage
            // collector from running the finalizer a second time.
            GC.SuppressFinalize(this);
        }
    }
}
