/*
 * Bridges the COM connection-point events for book updates, book XML updates and shutdown to .NET
 * event handlers. Each added handler gets its own sink helper, which is advised on a connection
 * point found lazily from the container given to the constructor. The returned cookie is kept on
 * the helper so that remove can unadvise exactly that subscription. All three events share one
 * helper list and one connection point, so the point is looked up on the first add and released
 * only when the last helper of any event goes. Add and remove lock the instance, so they never
 * interleave.
 */
namespace BraveNex
{
    using System;
    using System.Runtime;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Collections;

    internal sealed partial class _ISTIBookEvents_EventProvider : _ISTIBookEvents_Event, IDisposable
    {
        /// <summary>
        /// Set only by the constructor and read only by Init; if it is null, the first add throws.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one sink helper per added handler, for all three events together. It is null
        /// before the first add and after the last remove, which is why every remove checks it
        /// before scanning.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;        
        /// <summary>
        /// Null means no live connection. Add tests this to decide whether to call Init, and the
        /// final remove sets it back to null.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Runs on the first add, and again on the first add after the last handler was removed.
        /// The list is recreated empty each time. The event interface's ID looks up the
        /// connection point.
        /// </summary>
        private void Init()
        {
            IConnectionPoint pCP = null;
            Guid tmpGuid = typeof(_ISTIBookEvents).GUID;
            m_ConnectionPointContainer.FindConnectionPoint(ref tmpGuid, out pCP);
            m_ConnectionPoint = pCP;         
            m_aEventSinkHelpers = new ArrayList();            
        }

        #region _ISTIBookEvents_Event Members

        public event _ISTIBookEvents_OnSTIBookUpdateEventHandler OnSTIBookUpdate
        {
            add
            {
                lock (this)
                {
                    // Init has to come first because Advise below is called on the connection
                    // point that Init sets.
                    if (m_ConnectionPoint == null)
                        Init();
                    _ISTIBookEvents_SinkHelper sinkHelper = new _ISTIBookEvents_SinkHelper();
                    int cookie = 0;
                    // The cookie names this one subscription; Unadvise needs the same value, so it
                    // is stored on the helper.
                    m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_OnSTIBookUpdateDelegate = value;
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
                        _ISTIBookEvents_SinkHelper sinkHelper = (_ISTIBookEvents_SinkHelper)m_aEventSinkHelpers[i];
                        // Helpers made for the other two events leave this delegate field null, so
                        // the null test skips them. Only the first match is removed, so a handler
                        // added twice needs two removes.
                        if (null != sinkHelper.m_OnSTIBookUpdateDelegate && sinkHelper.m_OnSTIBookUpdateDelegate.Equals(value))
                        {
                            m_aEventSinkHelpers.RemoveAt(i);
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                            // count was read before RemoveAt, so 1 here means the list is now
                            // empty across all three events. Worked example: with one update
                            // handler and one shutdown handler, removing the update sees count 2
                            // and keeps the connection; removing the shutdown then sees 1 and
                            // releases it.
                            if (count == 1)
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                // With both fields null, the next add runs Init again and starts a
                                // new list.
                                m_aEventSinkHelpers = null;
                            }
                            // The loop bound is stale after RemoveAt, so stopping here also avoids
                            // reading past the shortened list.
                            break;
                        }
                    }                    
                }
            }
        }       

        public event _ISTIBookEvents_OnSTIShutdownEventHandler OnSTIShutdown
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();
                    _ISTIBookEvents_SinkHelper sinkHelper = new _ISTIBookEvents_SinkHelper();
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
                        _ISTIBookEvents_SinkHelper sinkHelper = (_ISTIBookEvents_SinkHelper)m_aEventSinkHelpers[i];
                        // This follows the same matching rule as the update event, but tests only
                        // the shutdown delegate field.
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

        public event _ISTIBookEvents_OnSTIBookUpdateXMLEventHandler OnSTIBookUpdateXML
        {
            add
            {
                lock (this)
                {
                    if (m_ConnectionPoint == null)
                        Init();
                    _ISTIBookEvents_SinkHelper sinkHelper = new _ISTIBookEvents_SinkHelper();
                    int cookie = 0;
                    m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    sinkHelper.m_OnSTIBookUpdateXMLDelegate = value;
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
                        _ISTIBookEvents_SinkHelper sinkHelper = (_ISTIBookEvents_SinkHelper)m_aEventSinkHelpers[i];
                        // Only helpers created by the XML add have this field set.
                        if (null != sinkHelper.m_OnSTIBookUpdateXMLDelegate && sinkHelper.m_OnSTIBookUpdateXMLDelegate.Equals(value))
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

        #endregion        

        public _ISTIBookEvents_EventProvider(Object connectionContainer)
        {
            // The explicit cast throws InvalidCastException when the object lacks the interface. A
            // null argument passes the cast and fails only at the first add.
            m_ConnectionPointContainer = (IConnectionPointContainer)connectionContainer;
        }

        #region IDisposable Members
        public void Dispose()
        {
            // SuppressFinalize comes after this call, so if ReleaseEventSinks throws, finalization
            // stays requested.
            ReleaseEventSinks();
            GC.SuppressFinalize(this);
        }
        #endregion
    }
}
