/*
 * Connects .NET event subscriptions to a COM connection point. The constructor stores a connection
 * point container, and the first add_ call uses Init to look up the connection point for the
 * _ISTIAcctMaintEvents interface. Each add_ method advises a new sink helper that carries the
 * handler and the returned cookie, and keeps it in one list shared by all three events. Each
 * remove_ method finds the first helper whose matching delegate equals the handler, unadvises it
 * by cookie and drops it; when the last helper goes, the connection point is released and both
 * fields are cleared, so a later add starts again with Init. Every add and remove call locks on
 * the instance.
 */
namespace BraveNex
{
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System;

    internal sealed partial class _ISTIAcctMaintEvents_EventProvider : _ISTIAcctMaintEvents_Event, IDisposable
    {
        /// <summary>
        /// Set once by the constructor; Init reads it each time the connection point has to be
        /// found again.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one entry per advised sink across all three events. It is null before the first
        /// Init and again after the last removal.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null means either not yet looked up or already released; the add_ methods test it to
        /// decide whether Init must run.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Asks the container for the connection point whose IID is the GUID of
        /// _ISTIAcctMaintEvents, then starts a new empty helper list.
        /// </summary>
        private void Init()
        {
            IConnectionPoint pConnectionPoint = null;
            Guid g = typeof(_ISTIAcctMaintEvents).GUID;
            m_ConnectionPointContainer.FindConnectionPoint(ref g, out pConnectionPoint);
            m_ConnectionPoint = pConnectionPoint;
            m_aEventSinkHelpers = new ArrayList();
        }

        
        public void add_OnSTIAcctUpdate(_ISTIAcctMaintEvents_OnSTIAcctUpdateEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                // Passing lockTaken lets the finally block exit only a lock that was actually
                // acquired, even if Enter itself fails.
                System.Threading.Monitor.Enter(this, ref lockTaken);
                _ISTIAcctMaintEvents_SinkHelper helper;
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                // Each call makes its own sink, even for a handler already added. Adding the same
                // handler twice gives two advises, and two removals are needed to undo them.
                helper = new _ISTIAcctMaintEvents_SinkHelper();
                int pdwCookie = 0;
                // The cookie from Advise is the only key Unadvise accepts, so it is stored on the
                // helper before the helper enters the list.
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                // Only this event's delegate field is set and the other two stay null, which the
                // null checks in the other remove_ methods rely on to skip this helper.
                helper.m_OnSTIAcctUpdateDelegate = value;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        public void remove_OnSTIAcctUpdate(_ISTIAcctMaintEvents_OnSTIAcctUpdateEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    int index = 0;
                    // count is read before RemoveAt, so a count of 1 below means the list held
                    // exactly this one helper. For example, with two helpers and one removed,
                    // count is 2, the loop breaks and the connection point stays.
                    int count = this.m_aEventSinkHelpers.Count;
                    if (0 < count)
                    {
                        while (true)
                        {
                            _ISTIAcctMaintEvents_SinkHelper helper = (_ISTIAcctMaintEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                            // Delegate Equals compares target and method. A null value never
                            // matches, and if nothing matches, the loop stops at index == count
                            // and leaves the list unchanged.
                            if ((helper.m_OnSTIAcctUpdateDelegate != null) && helper.m_OnSTIAcctUpdateDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                // The stored cookie identifies this sink's advise, so only this
                                // subscription is cut at the source.
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count > 1)
                                {
                                    break;
                                }
                                // The removed helper was the last one for all three events, so the
                                // COM connection point is released and both fields are cleared;
                                // the next add_ call runs Init again.
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            index++;
                            if (index >= count)
                            {
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same steps as add_OnSTIAcctUpdate, but the helper carries only the shutdown delegate.
        /// </summary>
        public void add_OnSTIShutdown(_ISTIAcctMaintEvents_OnSTIShutdownEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                _ISTIAcctMaintEvents_SinkHelper helper;
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                helper = new _ISTIAcctMaintEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_OnSTIShutdownDelegate = value;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same search as remove_OnSTIAcctUpdate, matched on the shutdown delegate; only the first
        /// equal helper is removed per call.
        /// </summary>
        public void remove_OnSTIShutdown(_ISTIAcctMaintEvents_OnSTIShutdownEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    int index = 0;
                    int count = this.m_aEventSinkHelpers.Count;
                    if (0 < count)
                    {
                        while (true)
                        {
                            _ISTIAcctMaintEvents_SinkHelper helper = (_ISTIAcctMaintEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                            if ((helper.m_OnSTIShutdownDelegate != null) && helper.m_OnSTIShutdownDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count > 1)
                                {
                                    break;
                                }
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            index++;
                            if (index >= count)
                            {
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same steps as add_OnSTIAcctUpdate, but the helper carries only the XML update delegate.
        /// </summary>
        public void add_OnSTIAcctUpdateXML(_ISTIAcctMaintEvents_OnSTIAcctUpdateXMLEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                _ISTIAcctMaintEvents_SinkHelper helper;
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                helper = new _ISTIAcctMaintEvents_SinkHelper();
                int pdwCookie = 0;
                this.m_ConnectionPoint.Advise(helper, out pdwCookie);
                helper.m_dwCookie = pdwCookie;
                helper.m_OnSTIAcctUpdateXMLDelegate = value;
                this.m_aEventSinkHelpers.Add(helper);
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same search as remove_OnSTIAcctUpdate, matched on the XML update delegate; the
        /// connection point is released only when this was the last helper of any event.
        /// </summary>
        public void remove_OnSTIAcctUpdateXML(_ISTIAcctMaintEvents_OnSTIAcctUpdateXMLEventHandler value)
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (this.m_aEventSinkHelpers != null)
                {
                    int index = 0;
                    int count = this.m_aEventSinkHelpers.Count;
                    if (0 < count)
                    {
                        while (true)
                        {
                            _ISTIAcctMaintEvents_SinkHelper helper = (_ISTIAcctMaintEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                            if ((helper.m_OnSTIAcctUpdateXMLDelegate != null) && helper.m_OnSTIAcctUpdateXMLDelegate.Equals(value))
                            {
                                this.m_aEventSinkHelpers.RemoveAt(index);
                                this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                if (count > 1)
                                {
                                    break;
                                }
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                                break;
                            }
                            index++;
                            if (index >= count)
                            {
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (lockTaken)
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// An object that does not implement IConnectionPointContainer throws InvalidCastException
        /// here. A null passes the cast and fails later, in Init on the first add.
        /// </summary>
        public _ISTIAcctMaintEvents_EventProvider(object container)
        {
            this.m_ConnectionPointContainer = (IConnectionPointContainer) container;
        }


        /// <summary>
        /// Calls ReleaseEventSinks, then tells the runtime not to finalize this instance.
        /// </summary>
        public void Dispose()
        {
            this.ReleaseEventSinks();
            GC.SuppressFinalize(this);
        }
    }
}
