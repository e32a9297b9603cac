/*
 * Turns the COM connection-point events for position updates, position XML updates and shutdown
 * into .NET events. Adding a handler wraps it in a new sink helper, advises that helper on a
 * connection point found on first use, and records the cookie. Removing a handler finds its
 * helper, unadvises it by that cookie and, once no helpers remain for any of the three events,
 * releases the connection point. One list, one connection point and the instance lock are shared
 * by all six accessors.
 */
namespace BraveNex
{
    using System;
    using System.Runtime;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Collections;

    internal sealed partial class _ISTIPositionEvents_EventProvider : _ISTIPositionEvents_Event, IDisposable
    {
        /// <summary>
        /// The container cast in the constructor; Init queries it again each time the connection
        /// has been dropped.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Sink helpers for all three events share this list, so its count is the total number of
        /// live subscriptions. It is null whenever no connection is held.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;        
        /// <summary>
        /// Reset to null together with the list, so add can use it alone to tell whether Init is
        /// due.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Called lazily from every add when no connection point is held, including after the last
        /// handler was removed. The list always starts empty here. The event interface's
        /// ID is passed to FindConnectionPoint.
        /// </summary>
        private void Init()
        {
            IConnectionPoint pCP = null;
            Guid tmpGuid = typeof(_ISTIPositionEvents).GUID;
            m_ConnectionPointContainer.FindConnectionPoint(ref tmpGuid, out pCP);
            m_ConnectionPoint = pCP;         
            m_aEventSinkHelpers = new ArrayList();            
        }

        #region _ISTIPositionEvents_Event Members

        public event _ISTIPositionEvents_OnSTIPositionUpdateEventHandler OnSTIPositionUpdate
        {
            add
            {
                lock (this)
                {
                    // Without this check, Advise would be called on a null connection point on the
                    // first add or after a full release.
                    if (m_ConnectionPoint == null)
                        Init();
                    _ISTIPositionEvents_SinkHelper sinkHelper = new _ISTIPositionEvents_SinkHelper();
                    int cookie = 0;
                    // Each handler is advised separately, so the source keeps one subscription per
                    // helper rather than one per provider.
                    m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_OnSTIPositionUpdateDelegate = value;
                    m_aEventSinkHelpers.Add(sinkHelper);                  
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                        return;
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _ISTIPositionEvents_SinkHelper sinkHelper = (_ISTIPositionEvents_SinkHelper)m_aEventSinkHelpers[i];
                        // A helper carries only the delegate of the event that created it; the
                        // others stay null. Delegate Equals matches by target and method, so an
                        // equal delegate built elsewhere also removes the subscription.
                        if (null != sinkHelper.m_OnSTIPositionUpdateDelegate && sinkHelper.m_OnSTIPositionUpdateDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // Compared with the size taken before removal. If three helpers exist,
                            // removing one leaves two and the connection point is kept; only the
                            // remove that finds exactly one releases it.
                            if (count == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // The list is dropped with the connection, so a later remove
                                // returns early until an add runs Init.
                                m_aEventSinkHelpers = null;
                            }
                            // Ending the scan here keeps index i from running to the old count
                            // after the list has shrunk.
                            break;
                        }
                    }                    
                }
            }
        }       

        public event _ISTIPositionEvents_OnSTIShutdownEventHandler OnSTIShutdown
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();
                    _ISTIPositionEvents_SinkHelper sinkHelper = new _ISTIPositionEvents_SinkHelper();
                    int cookie = 0;
                    m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_OnSTIShutdownDelegate = value;
                    m_aEventSinkHelpers.Add(sinkHelper);                  
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                        return;
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _ISTIPositionEvents_SinkHelper sinkHelper = (_ISTIPositionEvents_SinkHelper)m_aEventSinkHelpers[i];
                        // Same scan as for position updates, but it tests the shutdown delegate
                        // field.
                        if (null != sinkHelper.m_OnSTIShutdownDelegate && sinkHelper.m_OnSTIShutdownDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (count == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }                    
                }
            }
        }       

        public event _ISTIPositionEvents_OnSTIPositionUpdateXMLEventHandler OnSTIPositionUpdateXML
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();
                    _ISTIPositionEvents_SinkHelper sinkHelper = new _ISTIPositionEvents_SinkHelper();
                    int cookie = 0;
                    m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_OnSTIPositionUpdateXMLDelegate = value;
                    m_aEventSinkHelpers.Add(sinkHelper);                  
                }
            }
            remove
            {
                lock (this)
                {
                    if (m_aEventSinkHelpers == null)
                        return;
                    int count = m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        _ISTIPositionEvents_SinkHelper sinkHelper = (_ISTIPositionEvents_SinkHelper)m_aEventSinkHelpers[i];
                        // Only helpers created by the XML add set this field, so helpers for the
                        // other two events are passed over.
                        if (null != sinkHelper.m_OnSTIPositionUpdateXMLDelegate && sinkHelper.m_OnSTIPositionUpdateXMLDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            if (count == 1)
                            {
                                // The connection point is released only here, and only once the
                                // list has emptied.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }                    
                }
            }
        }       

        #endregion        

        public _ISTIPositionEvents_EventProvider(Object connectionContainer)
        {
            // A failed cast throws InvalidCastException here. A null container is accepted and
            // only throws when Init runs.
            m_ConnectionPointContainer = (IConnectionPointContainer)connectionContainer;
        }

        #region IDisposable Members
        public void Dispose()
        {
            // SuppressFinalize runs only if this call returns normally.
            ReleaseEventSinks();
            GC.SuppressFinalize(this);
        }
        #endregion
    }
}
