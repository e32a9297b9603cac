/*
 * Bridges .NET event subscription to a COM connection point for the _ISTIQuoteEvents source
 * interface. Each add_ method creates a new _ISTIQuoteEvents_SinkHelper, advises it on the
 * connection point, and keeps it with its cookie in one shared list. Each remove_ method finds the
 * matching helper, unadvises it by cookie and drops it. The connection point is looked up lazily
 * on the first add and released when the shared list goes from one helper to none; after that, the
 * next add looks it up again. All add and remove calls lock on the provider instance, so they run
 * one at a time.
 */
namespace BraveNex {
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Threading;

    internal sealed partial class _ISTIQuoteEvents_EventProvider : _ISTIQuoteEvents_Event, IDisposable {
        
        /// <summary>
        /// Set once by the constructor from the object passed in. Init queries it whenever the
        /// connection point has to be found, whether for the first time or after a full release.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Holds one helper per successful add, across every event kind, in subscription order. It
        /// is null before the first add and again after the last helper is removed. Init replaces
        /// it with a new empty list.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        
        /// <summary>
        /// Null means the connection point is not yet looked up or has been released. Every add_
        /// method tests it to decide whether Init must run. Every remove_ method requires it to be
        /// non-null before it will match a helper.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Called only from the add_ methods while the lock is held, and only when
        /// m_ConnectionPoint is null.
        /// </summary>
        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pConnectionPoint = null;
            // The GUID comes from the _ISTIQuoteEvents type's metadata, so the container is asked
            // for the connection point of that source interface. It is copied to a local because
            // FindConnectionPoint takes it by ref.
            System.Guid tmpGuid = typeof(_ISTIQuoteEvents).GUID;
            // If this lookup throws, neither field is changed, and the calling add_ method fails
            // before any helper is created.
            m_ConnectionPointContainer.FindConnectionPoint(ref tmpGuid, out pConnectionPoint);
            m_ConnectionPoint = pConnectionPoint;
            // A new empty list pairs with the newly found connection point, so helpers from before
            // a full release never carry over.
            m_aEventSinkHelpers = new ArrayList();
        }
        
        /// <summary>
        /// Subscribes handler to the quote-update event by giving it its own sink helper. Adding
        /// the same delegate twice yields two helpers and two cookies, so two remove calls are
        /// needed to drop both.
        /// </summary>
        public void add_OnSTIQuoteUpdate(_ISTIQuoteEvents_OnSTIQuoteUpdateEventHandler handler) {
            try {
                // The provider itself is the lock object, shared by every add_ and remove_ method,
                // so subscriptions of different kinds cannot interleave. Exit in the finally block
                // releases the lock even when Advise throws.
                Monitor.Enter(this);
                int cookie;
                _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                // This is the first subscription, or the first after the last helper was removed,
                // so the connection point is looked up before advising.
                if (m_ConnectionPoint == null) {
                    this.Init();
                }
                // Only this kind's delegate field is assigned on the new helper, which is what
                // lets each remove_ method match on its own field.
                tmpSinkHelper = new _ISTIQuoteEvents_SinkHelper();
                cookie = 0;
                // Advise registers the helper with the COM source and returns the cookie that
                // identifies this registration. If it throws, the helper is never stored, while a
                // connection point found by Init just before stays in place with an empty list.
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                // The cookie is kept on the helper because Unadvise needs it; it is the only link
                // from a list entry back to its registration.
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnSTIQuoteUpdateDelegate = handler;
                // The helper is added last, so every list entry has a cookie from a successful
                // Advise.
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes the first helper whose quote-update delegate equals handler. An unknown
        /// delegate, or a call made when nothing is subscribed, changes nothing.
        /// </summary>
        public void remove_OnSTIQuoteUpdate(_ISTIQuoteEvents_OnSTIQuoteUpdateEventHandler handler) {
            try {
                // Same lock as the add_ methods, so the list and connection point cannot change
                // under this scan.
                Monitor.Enter(this);
                // A null list means no helper is subscribed, either before any add or after a full
                // release; the call then does nothing.
                if (m_aEventSinkHelpers != null) {
                    _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                    // count is read before removal. It decides whether this removal empties
                    // the list. For example, with 3 helpers count is 3, one is removed, 2 remain
                    // and the connection point is kept. With 1 helper count is 1 and the list
                    // becomes empty.
                    int index, count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++) {
                        tmpSinkHelper = (_ISTIQuoteEvents_SinkHelper)m_aEventSinkHelpers[index];
                        // Only this event kind's field is compared. Delegate.Equals matches on the
                        // same target and method, so an equivalent delegate built separately still
                        // matches. A helper whose field is null, including one added with a null
                        // handler, is never matched.
                        if (tmpSinkHelper.m_OnSTIQuoteUpdateDelegate != null
                                    && tmpSinkHelper.m_OnSTIQuoteUpdateDelegate.Equals(handler)
                                    && m_ConnectionPoint != null) {
                            // Removal happens before Unadvise, so if Unadvise throws the helper is
                            // already out of the list. The loop always breaks right after, so the
                            // shifted indices are never read.
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            // count covers helpers of every event kind, not just this one. With
                            // one quote-update helper and one shutdown helper, count is 2, so
                            // removing the quote-update helper keeps the connection point for the
                            // shutdown helper.
                            if (count > 1) {
                                break;
                            }
                            // Reached only when the removed helper was the last one of any kind.
                            // The COM reference is released and both fields are nulled, which
                            // makes the next add_ call run Init again.
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes handler to the quote-snap event using the same steps as add_OnSTIQuoteUpdate.
        /// The delegate goes into m_OnSTIQuoteSnapDelegate, the field remove_OnSTIQuoteSnap
        /// compares against.
        /// </summary>
        public void add_OnSTIQuoteSnap(_ISTIQuoteEvents_OnSTIQuoteSnapEventHandler handler) {
            try {
                Monitor.Enter(this);
                int cookie;
                _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                if (m_ConnectionPoint == null) {
                    this.Init();
                }
                tmpSinkHelper = new _ISTIQuoteEvents_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnSTIQuoteSnapDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Drops the earliest-added helper whose snap delegate equals handler. Helpers of other
        /// kinds are skipped even when their delegate equals handler. If nothing matches, the list
        /// and connection point are left as they were.
        /// </summary>
        public void remove_OnSTIQuoteSnap(_ISTIQuoteEvents_OnSTIQuoteSnapEventHandler handler) {
            try {
                Monitor.Enter(this);
                if (m_aEventSinkHelpers != null) {
                    _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                    int index, count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++) {
                        tmpSinkHelper = (_ISTIQuoteEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (tmpSinkHelper.m_OnSTIQuoteSnapDelegate != null
                                    && tmpSinkHelper.m_OnSTIQuoteSnapDelegate.Equals(handler)
                                    && m_ConnectionPoint != null) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (count > 1) {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes handler to the shutdown event. A shutdown helper counts toward the shared
        /// list like any other, so while it stays subscribed, removing handlers of other kinds
        /// never releases the connection point.
        /// </summary>
        public void add_OnSTIShutdown(_ISTIQuoteEvents_OnSTIShutdownEventHandler handler) {
            try {
                Monitor.Enter(this);
                int cookie;
                _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                if (m_ConnectionPoint == null) {
                    this.Init();
                }
                tmpSinkHelper = new _ISTIQuoteEvents_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnSTIShutdownDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Unsubscribes the first shutdown helper equal to handler. If that helper is the only
        /// entry left, the connection point is released here, and a later add of any kind looks it
        /// up anew.
        /// </summary>
        public void remove_OnSTIShutdown(_ISTIQuoteEvents_OnSTIShutdownEventHandler handler) {
            try {
                Monitor.Enter(this);
                if (m_aEventSinkHelpers != null) {
                    _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                    int index, count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++) {
                        tmpSinkHelper = (_ISTIQuoteEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (tmpSinkHelper.m_OnSTIShutdownDelegate != null
                                    && tmpSinkHelper.m_OnSTIShutdownDelegate.Equals(handler)
                                    && m_ConnectionPoint != null) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (count > 1) {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes handler to the quote-request event through its own helper and cookie; the
        /// delegate is stored in m_OnSTIQuoteRqstDelegate.
        /// </summary>
        public void add_OnSTIQuoteRqst(_ISTIQuoteEvents_OnSTIQuoteRqstEventHandler handler) {
            try {
                Monitor.Enter(this);
                int cookie;
                _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                if (m_ConnectionPoint == null) {
                    this.Init();
                }
                tmpSinkHelper = new _ISTIQuoteEvents_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnSTIQuoteRqstDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes one quote-request helper per call. For example, a handler added twice sits at
        /// indices 0 and 3. The first call removes index 0, and the second call finds the other
        /// copy at what is then index 2.
        /// </summary>
        public void remove_OnSTIQuoteRqst(_ISTIQuoteEvents_OnSTIQuoteRqstEventHandler handler) {
            try {
                Monitor.Enter(this);
                if (m_aEventSinkHelpers != null) {
                    _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                    int index, count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++) {
                        tmpSinkHelper = (_ISTIQuoteEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (tmpSinkHelper.m_OnSTIQuoteRqstDelegate != null
                                    && tmpSinkHelper.m_OnSTIQuoteRqstDelegate.Equals(handler)
                                    && m_ConnectionPoint != null) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (count > 1) {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes handler to the Greeks-update event. Passing null still advises and stores a
        /// helper, but no remove_ call matches it, because the remove_ check skips null fields.
        /// </summary>
        public void add_OnSTIGreeksUpdate(_ISTIQuoteEvents_OnSTIGreeksUpdateEventHandler handler) {
            try {
                Monitor.Enter(this);
                int cookie;
                _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                if (m_ConnectionPoint == null) {
                    this.Init();
                }
                tmpSinkHelper = new _ISTIQuoteEvents_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnSTIGreeksUpdateDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Scans at most count entries, where count was read before any removal. The scan stops at
        /// the first match, so at most one helper is unadvised per call.
        /// </summary>
        public void remove_OnSTIGreeksUpdate(_ISTIQuoteEvents_OnSTIGreeksUpdateEventHandler handler) {
            try {
                Monitor.Enter(this);
                if (m_aEventSinkHelpers != null) {
                    _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                    int index, count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++) {
                        tmpSinkHelper = (_ISTIQuoteEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (tmpSinkHelper.m_OnSTIGreeksUpdateDelegate != null
                                    && tmpSinkHelper.m_OnSTIGreeksUpdateDelegate.Equals(handler)
                                    && m_ConnectionPoint != null) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (count > 1) {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes handler to the news-update event. The whole check, Init, Advise and Add
        /// sequence runs under the lock, so two threads adding at once cannot both run Init.
        /// </summary>
        public void add_OnSTINewsUpdate(_ISTIQuoteEvents_OnSTINewsUpdateEventHandler handler) {
            try {
                Monitor.Enter(this);
                int cookie;
                _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                if (m_ConnectionPoint == null) {
                    this.Init();
                }
                tmpSinkHelper = new _ISTIQuoteEvents_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnSTINewsUpdateDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Matching requires m_ConnectionPoint to be non-null as well as the news delegate to be
        /// equal; when the connection point is null, nothing is removed and the call returns
        /// quietly.
        /// </summary>
        public void remove_OnSTINewsUpdate(_ISTIQuoteEvents_OnSTINewsUpdateEventHandler handler) {
            try {
                Monitor.Enter(this);
                if (m_aEventSinkHelpers != null) {
                    _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                    int index, count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++) {
                        tmpSinkHelper = (_ISTIQuoteEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (tmpSinkHelper.m_OnSTINewsUpdateDelegate != null
                                    && tmpSinkHelper.m_OnSTINewsUpdateDelegate.Equals(handler)
                                    && m_ConnectionPoint != null) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (count > 1) {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes handler to the XML form of quote updates. It gets a helper separate from any
        /// plain quote-update subscription, even if the same object handles both.
        /// </summary>
        public void add_OnSTIQuoteUpdateXML(_ISTIQuoteEvents_OnSTIQuoteUpdateXMLEventHandler handler) {
            try {
                Monitor.Enter(this);
                int cookie;
                _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                if (m_ConnectionPoint == null) {
                    this.Init();
                }
                tmpSinkHelper = new _ISTIQuoteEvents_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnSTIQuoteUpdateXMLDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Matches only m_OnSTIQuoteUpdateXMLDelegate, so removing the XML handler leaves a plain
        /// quote-update subscription for the same object untouched.
        /// </summary>
        public void remove_OnSTIQuoteUpdateXML(_ISTIQuoteEvents_OnSTIQuoteUpdateXMLEventHandler handler) {
            try {
                Monitor.Enter(this);
                if (m_aEventSinkHelpers != null) {
                    _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                    int index, count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++) {
                        tmpSinkHelper = (_ISTIQuoteEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (tmpSinkHelper.m_OnSTIQuoteUpdateXMLDelegate != null
                                    && tmpSinkHelper.m_OnSTIQuoteUpdateXMLDelegate.Equals(handler)
                                    && m_ConnectionPoint != null) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (count > 1) {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes handler to the XML quote-snap event and appends its helper at the end of the
        /// shared list, after every earlier subscription of any kind.
        /// </summary>
        public void add_OnSTIQuoteSnapXML(_ISTIQuoteEvents_OnSTIQuoteSnapXMLEventHandler handler) {
            try {
                Monitor.Enter(this);
                int cookie;
                _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                if (m_ConnectionPoint == null) {
                    this.Init();
                }
                tmpSinkHelper = new _ISTIQuoteEvents_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnSTIQuoteSnapXMLDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// The cookie passed to Unadvise is the one Advise returned when this helper was added, so
        /// the COM source drops exactly that registration and not any other one for the same
        /// handler.
        /// </summary>
        public void remove_OnSTIQuoteSnapXML(_ISTIQuoteEvents_OnSTIQuoteSnapXMLEventHandler handler) {
            try {
                Monitor.Enter(this);
                if (m_aEventSinkHelpers != null) {
                    _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                    int index, count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++) {
                        tmpSinkHelper = (_ISTIQuoteEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (tmpSinkHelper.m_OnSTIQuoteSnapXMLDelegate != null
                                    && tmpSinkHelper.m_OnSTIQuoteSnapXMLDelegate.Equals(handler)
                                    && m_ConnectionPoint != null) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (count > 1) {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes handler to the XML quote-request event. The zero written to cookie beforehand
        /// is overwritten, because Advise returns the cookie as an out argument.
        /// </summary>
        public void add_OnSTIQuoteRqstXML(_ISTIQuoteEvents_OnSTIQuoteRqstXMLEventHandler handler) {
            try {
                Monitor.Enter(this);
                int cookie;
                _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                if (m_ConnectionPoint == null) {
                    this.Init();
                }
                tmpSinkHelper = new _ISTIQuoteEvents_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnSTIQuoteRqstXMLDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Holds the lock for the whole scan and for any Unadvise or release, so a concurrent add_
        /// waits until the connection point is either kept or nulled.
        /// </summary>
        public void remove_OnSTIQuoteRqstXML(_ISTIQuoteEvents_OnSTIQuoteRqstXMLEventHandler handler) {
            try {
                Monitor.Enter(this);
                if (m_aEventSinkHelpers != null) {
                    _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                    int index, count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++) {
                        tmpSinkHelper = (_ISTIQuoteEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (tmpSinkHelper.m_OnSTIQuoteRqstXMLDelegate != null
                                    && tmpSinkHelper.m_OnSTIQuoteRqstXMLDelegate.Equals(handler)
                                    && m_ConnectionPoint != null) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (count > 1) {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes handler to the XML Greeks-update event. If an earlier removal released the
        /// connection point, this call rebuilds it and a new list through Init before advising.
        /// </summary>
        public void add_OnSTIGreeksUpdateXML(_ISTIQuoteEvents_OnSTIGreeksUpdateXMLEventHandler handler) {
            try {
                Monitor.Enter(this);
                int cookie;
                _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                if (m_ConnectionPoint == null) {
                    this.Init();
                }
                tmpSinkHelper = new _ISTIQuoteEvents_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnSTIGreeksUpdateXMLDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Example with a Greeks XML helper at index 1 behind one other helper: count is 2, index 0
        /// fails the check, and index 1 matches and is unadvised. Because 2 is above 1, the
        /// connection point is kept.
        /// </summary>
        public void remove_OnSTIGreeksUpdateXML(_ISTIQuoteEvents_OnSTIGreeksUpdateXMLEventHandler handler) {
            try {
                Monitor.Enter(this);
                if (m_aEventSinkHelpers != null) {
                    _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                    int index, count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++) {
                        tmpSinkHelper = (_ISTIQuoteEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (tmpSinkHelper.m_OnSTIGreeksUpdateXMLDelegate != null
                                    && tmpSinkHelper.m_OnSTIGreeksUpdateXMLDelegate.Equals(handler)
                                    && m_ConnectionPoint != null) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (count > 1) {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes handler to the XML news-update event. The handler is stored on the helper
        /// only after Advise succeeds, so a failed Advise leaves no trace of it in the list.
        /// </summary>
        public void add_OnSTINewsUpdateXML(_ISTIQuoteEvents_OnSTINewsUpdateXMLEventHandler handler) {
            try {
                Monitor.Enter(this);
                int cookie;
                _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                if (m_ConnectionPoint == null) {
                    this.Init();
                }
                tmpSinkHelper = new _ISTIQuoteEvents_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnSTINewsUpdateXMLDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// A handler that was never added, or was added under a different event kind, walks the
        /// whole list without a match and leaves everything unchanged.
        /// </summary>
        public void remove_OnSTINewsUpdateXML(_ISTIQuoteEvents_OnSTINewsUpdateXMLEventHandler handler) {
            try {
                Monitor.Enter(this);
                if (m_aEventSinkHelpers != null) {
                    _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                    int index, count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++) {
                        tmpSinkHelper = (_ISTIQuoteEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (tmpSinkHelper.m_OnSTINewsUpdateXMLDelegate != null
                                    && tmpSinkHelper.m_OnSTINewsUpdateXMLDelegate.Equals(handler)
                                    && m_ConnectionPoint != null) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (count > 1) {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Subscribes handler to OnSTIL2Update, storing it in m_OnSTIL2UpdateDelegate of its own
        /// helper.
        /// </summary>
        public void add_OnSTIL2Update(_ISTIQuoteEvents_OnSTIL2UpdateEventHandler handler) {
            try {
                Monitor.Enter(this);
                int cookie;
                _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                if (m_ConnectionPoint == null) {
                    this.Init();
                }
                tmpSinkHelper = new _ISTIQuoteEvents_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnSTIL2UpdateDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// The release uses Marshal.ReleaseComObject, which decrements the runtime callable
        /// wrapper's reference count. The field is nulled right after, so this provider does not
        /// use the released wrapper again.
        /// </summary>
        public void remove_OnSTIL2Update(_ISTIQuoteEvents_OnSTIL2UpdateEventHandler handler) {
            try {
                Monitor.Enter(this);
                if (m_aEventSinkHelpers != null) {
                    _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                    int index, count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++) {
                        tmpSinkHelper = (_ISTIQuoteEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (tmpSinkHelper.m_OnSTIL2UpdateDelegate != null
                                    && tmpSinkHelper.m_OnSTIL2UpdateDelegate.Equals(handler)
                                    && m_ConnectionPoint != null) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (count > 1) {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes handler to OnSTIL2UpdateXML. Each call makes one Advise on the COM source, so
        /// subscribing n handlers makes n separate registrations rather than one combined delegate.
        /// </summary>
        public void add_OnSTIL2UpdateXML(_ISTIQuoteEvents_OnSTIL2UpdateXMLEventHandler handler) {
            try {
                Monitor.Enter(this);
                int cookie;
                _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                if (m_ConnectionPoint == null) {
                    this.Init();
                }
                tmpSinkHelper = new _ISTIQuoteEvents_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnSTIL2UpdateXMLDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Compares m_OnSTIL2UpdateXMLDelegate only, and unadvises using the matched helper's own
        /// cookie.
        /// </summary>
        public void remove_OnSTIL2UpdateXML(_ISTIQuoteEvents_OnSTIL2UpdateXMLEventHandler handler) {
            try {
                Monitor.Enter(this);
                if (m_aEventSinkHelpers != null) {
                    _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                    int index, count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++) {
                        tmpSinkHelper = (_ISTIQuoteEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (tmpSinkHelper.m_OnSTIL2UpdateXMLDelegate != null
                                    && tmpSinkHelper.m_OnSTIL2UpdateXMLDelegate.Equals(handler)
                                    && m_ConnectionPoint != null) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (count > 1) {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes handler to OnSTIL2Reply. Init runs at most once per call and only when no
        /// connection point is held, so an existing one is reused for every further subscription.
        /// </summary>
        public void add_OnSTIL2Reply(_ISTIQuoteEvents_OnSTIL2ReplyEventHandler handler) {
            try {
                Monitor.Enter(this);
                int cookie;
                _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                if (m_ConnectionPoint == null) {
                    this.Init();
                }
                tmpSinkHelper = new _ISTIQuoteEvents_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnSTIL2ReplyDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// After the last helper of any kind is removed here, both fields are null, and further
        /// remove_ calls of every kind return without work until an add_ runs.
        /// </summary>
        public void remove_OnSTIL2Reply(_ISTIQuoteEvents_OnSTIL2ReplyEventHandler handler) {
            try {
                Monitor.Enter(this);
                if (m_aEventSinkHelpers != null) {
                    _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                    int index, count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++) {
                        tmpSinkHelper = (_ISTIQuoteEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (tmpSinkHelper.m_OnSTIL2ReplyDelegate != null
                                    && tmpSinkHelper.m_OnSTIL2ReplyDelegate.Equals(handler)
                                    && m_ConnectionPoint != null) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (count > 1) {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes handler to OnSTIL2ReplyXML. The helper is appended only while the lock is
        /// held, so the ArrayList, which is not synchronized itself, is never written by two
        /// threads at once.
        /// </summary>
        public void add_OnSTIL2ReplyXML(_ISTIQuoteEvents_OnSTIL2ReplyXMLEventHandler handler) {
            try {
                Monitor.Enter(this);
                int cookie;
                _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                if (m_ConnectionPoint == null) {
                    this.Init();
                }
                tmpSinkHelper = new _ISTIQuoteEvents_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnSTIL2ReplyXMLDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Removes at most one helper whose OnSTIL2ReplyXML delegate equals handler. Casting each
        /// entry back to _ISTIQuoteEvents_SinkHelper holds because only the add_ methods insert
        /// into the list.
        /// </summary>
        public void remove_OnSTIL2ReplyXML(_ISTIQuoteEvents_OnSTIL2ReplyXMLEventHandler handler) {
            try {
                Monitor.Enter(this);
                if (m_aEventSinkHelpers != null) {
                    _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                    int index, count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++) {
                        tmpSinkHelper = (_ISTIQuoteEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (tmpSinkHelper.m_OnSTIL2ReplyXMLDelegate != null
                                    && tmpSinkHelper.m_OnSTIL2ReplyXMLDelegate.Equals(handler)
                                    && m_ConnectionPoint != null) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (count > 1) {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes handler to OnSTIScannerUpdate. As with every add_ method, the returned cookie
        /// is stored on the helper before the helper is listed.
        /// </summary>
        public void add_OnSTIScannerUpdate(_ISTIQuoteEvents_OnSTIScannerUpdateEventHandler handler) {
            try {
                Monitor.Enter(this);
                int cookie;
                _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                if (m_ConnectionPoint == null) {
                    this.Init();
                }
                tmpSinkHelper = new _ISTIQuoteEvents_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnSTIScannerUpdateDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// With count at 1 and a non-matching handler, the single helper stays and the connection
        /// point is kept; release happens only on an actual match.
        /// </summary>
        public void remove_OnSTIScannerUpdate(_ISTIQuoteEvents_OnSTIScannerUpdateEventHandler handler) {
            try {
                Monitor.Enter(this);
                if (m_aEventSinkHelpers != null) {
                    _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                    int index, count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++) {
                        tmpSinkHelper = (_ISTIQuoteEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (tmpSinkHelper.m_OnSTIScannerUpdateDelegate != null
                                    && tmpSinkHelper.m_OnSTIScannerUpdateDelegate.Equals(handler)
                                    && m_ConnectionPoint != null) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (count > 1) {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Subscribes handler to OnSTIScannerUpdateXML. The helper joins the same shared list and
        /// counts toward deciding when the connection point is released.
        /// </summary>
        public void add_OnSTIScannerUpdateXML(_ISTIQuoteEvents_OnSTIScannerUpdateXMLEventHandler handler) {
            try {
                Monitor.Enter(this);
                int cookie;
                _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                if (m_ConnectionPoint == null) {
                    this.Init();
                }
                tmpSinkHelper = new _ISTIQuoteEvents_SinkHelper();
                cookie = 0;
                m_ConnectionPoint.Advise(tmpSinkHelper, out cookie);
                tmpSinkHelper.m_dwCookie = cookie;
                tmpSinkHelper.m_OnSTIScannerUpdateXMLDelegate = handler;
                m_aEventSinkHelpers.Add(tmpSinkHelper);
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// If this removes the last helper, the provider returns to its state right after
        /// construction: container kept, connection point and list null.
        /// </summary>
        public void remove_OnSTIScannerUpdateXML(_ISTIQuoteEvents_OnSTIScannerUpdateXMLEventHandler handler) {
            try {
                Monitor.Enter(this);
                if (m_aEventSinkHelpers != null) {
                    _ISTIQuoteEvents_SinkHelper tmpSinkHelper;
                    int index, count = m_aEventSinkHelpers.Count;
                    for (index = 0; index < count; index++) {
                        tmpSinkHelper = (_ISTIQuoteEvents_SinkHelper)m_aEventSinkHelpers[index];
                        if (tmpSinkHelper.m_OnSTIScannerUpdateXMLDelegate != null
                                    && tmpSinkHelper.m_OnSTIScannerUpdateXMLDelegate.Equals(handler)
                                    && m_ConnectionPoint != null) {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(tmpSinkHelper.m_dwCookie);
                            if (count > 1) {
                                break;
                            }
                            Marshal.ReleaseComObject(m_ConnectionPoint);
                            m_ConnectionPoint = null;
                            m_aEventSinkHelpers = null;
                            break;
                        }
                    }
                }
            }
            finally {
                Monitor.Exit(this);
            }
        }
        
        /// <summary>
        /// Only stores the container; no COM call is made until the first add_. The cast throws
        /// InvalidCastException if container does not implement IConnectionPointContainer. A null
        /// container passes the cast and fails only when Init first runs.
        /// </summary>
        public _ISTIQuoteEvents_EventProvider(object container) {
            m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)container;
        }
        
        /// <summary>
        /// Invoking the Finalize MethodInfo taken from System.Object dispatches virtually, so any
        /// finalizer this class declares runs now. GC.SuppressFinalize then stops the garbage
        /// collector from running it again. The fields are not touched here.
        /// </summary>
        public void Dispose() {
            typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            System.GC.SuppressFinalize(this);
        }
    }
}
