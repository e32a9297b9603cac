/*
 * Completes five partial event provider classes with code that ties a COM connection point's
 * lifetime to managed cleanup. Each provider holds a connection point in `m_ConnectionPoint` and a
 * list of sink helpers in `m_aEventSinkHelpers`, each helper keeping the cookie `m_dwCookie` that
 * `Unadvise` takes. Under a lock on the provider, the cleanup unadvises every listed helper,
 * releases the connection point and nulls both fields. The quote provider does this in a finalizer
 * that swallows exceptions, and the other four do it in a private `ReleaseEventSinks`. The quote,
 * order/trade and account providers implement their `_Event` interface explicitly, each accessor
 * forwarding to an `add_`/`remove_` method.
 */
using System;
using System.Runtime.InteropServices;

namespace BraveNex
{
    // The parts of the event providers that their other files call but do not hold: the cleanup
    // that Dispose runs, and for the providers written with add_X/remove_X methods, the events of
    // their _Event interface, each forwarding to its pair of methods.

    internal sealed partial class _ISTIQuoteEvents_EventProvider
    {
        /// <summary>
        /// Dispose reaches this through object.Finalize. An exception must not leave a finalizer,
        /// so a failing Unadvise ends the cleanup silently.
        /// </summary>
        ~_ISTIQuoteEvents_EventProvider()
        {
            // The `try` covers the lock and every step inside it, so an exception from
            // `ReleaseComObject` is swallowed too. If `Unadvise` throws for one sink, the later
            // sinks are not unadvised and both fields keep their values.
            try
            {
                // Locking on the provider instance serializes this cleanup with any other code
                // that locks the same object.
                lock (this)
                {
                    // As the remove methods do for the last sink: every sink still listed is unadvised, the
                    // connection point is released and both fields are cleared for a later Init.
                    if (m_ConnectionPoint != null)
                    {
                        // With three sinks listed, three `Unadvise` calls run, each with that
                        // helper's `m_dwCookie`, before the release; an empty list goes straight
                        // to `ReleaseComObject`.
                        foreach (_ISTIQuoteEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                            m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                        // `ReleaseComObject` drops the runtime callable wrapper's reference at
                        // once rather than waiting for garbage collection. The wrapper must not be
                        // used afterwards, so the field is cleared next.
                        Marshal.ReleaseComObject(m_ConnectionPoint);
                        // With the field null, the check above fails on any later run, so a second
                        // cleanup does nothing.
                        m_ConnectionPoint = null;
                        // The cookies in the list belong to the connection point just released, so
                        // the list is dropped with it.
                        m_aEventSinkHelpers = null;
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// These explicit implementations make the events reachable only through an
        /// `_ISTIQuoteEvents_Event` reference. Each accessor passes the delegate unchanged to its
        /// `add_` or `remove_` method.
        /// </summary>
        event _ISTIQuoteEvents_OnSTIQuoteUpdateEventHandler _ISTIQuoteEvents_Event.OnSTIQuoteUpdate
        {
            add { add_OnSTIQuoteUpdate(value); }
            remove { remove_OnSTIQuoteUpdate(value); }
        }

        event _ISTIQuoteEvents_OnSTIQuoteSnapEventHandler _ISTIQuoteEvents_Event.OnSTIQuoteSnap
        {
            add { add_OnSTIQuoteSnap(value); }
            remove { remove_OnSTIQuoteSnap(value); }
        }

        /// <summary>
        /// Shutdown goes through the same `add_`/`remove_` pair. The accessor adds no check of its
        /// own, so null or duplicate handlers get whatever `add_OnSTIShutdown` does with them.
        /// </summary>
        event _ISTIQuoteEvents_OnSTIShutdownEventHandler _ISTIQuoteEvents_Event.OnSTIShutdown
        {
            add { add_OnSTIShutdown(value); }
            remove { remove_OnSTIShutdown(value); }
        }

        event _ISTIQuoteEvents_OnSTIQuoteRqstEventHandler _ISTIQuoteEvents_Event.OnSTIQuoteRqst
        {
            add { add_OnSTIQuoteRqst(value); }
            remove { remove_OnSTIQuoteRqst(value); }
        }

        event _ISTIQuoteEvents_OnSTIGreeksUpdateEventHandler _ISTIQuoteEvents_Event.OnSTIGreeksUpdate
        {
            add { add_OnSTIGreeksUpdate(value); }
            remove { remove_OnSTIGreeksUpdate(value); }
        }

        event _ISTIQuoteEvents_OnSTINewsUpdateEventHandler _ISTIQuoteEvents_Event.OnSTINewsUpdate
        {
            add { add_OnSTINewsUpdate(value); }
            remove { remove_OnSTINewsUpdate(value); }
        }

        event _ISTIQuoteEvents_OnSTIQuoteUpdateXMLEventHandler _ISTIQuoteEvents_Event.OnSTIQuoteUpdateXML
        {
            add { add_OnSTIQuoteUpdateXML(value); }
            remove { remove_OnSTIQuoteUpdateXML(value); }
        }

        event _ISTIQuoteEvents_OnSTIQuoteSnapXMLEventHandler _ISTIQuoteEvents_Event.OnSTIQuoteSnapXML
        {
            add { add_OnSTIQuoteSnapXML(value); }
            remove { remove_OnSTIQuoteSnapXML(value); }
        }

        event _ISTIQuoteEvents_OnSTIQuoteRqstXMLEventHandler _ISTIQuoteEvents_Event.OnSTIQuoteRqstXML
        {
            add { add_OnSTIQuoteRqstXML(value); }
            remove { remove_OnSTIQuoteRqstXML(value); }
        }

        event _ISTIQuoteEvents_OnSTIGreeksUpdateXMLEventHandler _ISTIQuoteEvents_Event.OnSTIGreeksUpdateXML
        {
            add { add_OnSTIGreeksUpdateXML(value); }
            remove { remove_OnSTIGreeksUpdateXML(value); }
        }

        event _ISTIQuoteEvents_OnSTINewsUpdateXMLEventHandler _ISTIQuoteEvents_Event.OnSTINewsUpdateXML
        {
            add { add_OnSTINewsUpdateXML(value); }
            remove { remove_OnSTINewsUpdateXML(value); }
        }

        event _ISTIQuoteEvents_OnSTIL2UpdateEventHandler _ISTIQuoteEvents_Event.OnSTIL2Update
        {
            add { add_OnSTIL2Update(value); }
            remove { remove_OnSTIL2Update(value); }
        }

        event _ISTIQuoteEvents_OnSTIL2UpdateXMLEventHandler _ISTIQuoteEvents_Event.OnSTIL2UpdateXML
        {
            add { add_OnSTIL2UpdateXML(value); }
            remove { remove_OnSTIL2UpdateXML(value); }
        }

        /// <summary>
        /// The L2 reply delegate has a `SafeArray` parameter, but forwarding needs nothing special,
        /// since only the delegate is passed, not its arguments.
        /// </summary>
        event _ISTIQuoteEvents_OnSTIL2ReplyEventHandler _ISTIQuoteEvents_Event.OnSTIL2Reply
        {
            add { add_OnSTIL2Reply(value); }
            remove { remove_OnSTIL2Reply(value); }
        }

        event _ISTIQuoteEvents_OnSTIL2ReplyXMLEventHandler _ISTIQuoteEvents_Event.OnSTIL2ReplyXML
        {
            add { add_OnSTIL2ReplyXML(value); }
            remove { remove_OnSTIL2ReplyXML(value); }
        }

        event _ISTIQuoteEvents_OnSTIScannerUpdateEventHandler _ISTIQuoteEvents_Event.OnSTIScannerUpdate
        {
            add { add_OnSTIScannerUpdate(value); }
            remove { remove_OnSTIScannerUpdate(value); }
        }

        event _ISTIQuoteEvents_OnSTIScannerUpdateXMLEventHandler _ISTIQuoteEvents_Event.OnSTIScannerUpdateXML
        {
            add { add_OnSTIScannerUpdateXML(value); }
            remove { remove_OnSTIScannerUpdateXML(value); }
        }
    }

    internal sealed partial class _ISTIPositionEvents_EventProvider
    {
        /// <summary>
        /// Unlike the quote provider's finalizer, this has no `try`. An exception from `Unadvise`
        /// or `ReleaseComObject` leaves the method, with the lock released by the `lock` statement,
        /// and reaches the caller.
        /// </summary>
        private void ReleaseEventSinks()
        {
            lock (this)
            {
                // As the remove methods do for the last sink: every sink still listed is unadvised, the
                // connection point is released and both fields are cleared for a later Init.
                if (m_ConnectionPoint != null)
                {
                    // Each listed helper's cookie goes back to the connection point before the
                    // point is released; unadvising after the release would call through a wrapper
                    // that is no longer usable.
                    foreach (_ISTIPositionEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                }
            }
        }
    }

    internal sealed partial class _ISTIBookEvents_EventProvider
    {
        /// <summary>
        /// Same steps as the position provider's `ReleaseEventSinks`, over
        /// `_ISTIBookEvents_SinkHelper` entries.
        /// </summary>
        private void ReleaseEventSinks()
        {
            lock (this)
            {
                // As the remove methods do for the last sink: every sink still listed is unadvised, the
                // connection point is released and both fields are cleared for a later Init.
                if (m_ConnectionPoint != null)
                {
                    foreach (_ISTIBookEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                }
            }
        }
    }

    internal sealed partial class _ISTIEventsEvents_EventProvider
    {
        /// <summary>
        /// Same release steps for the order and trade provider; here, too, exceptions reach the
        /// caller.
        /// </summary>
        private void ReleaseEventSinks()
        {
            lock (this)
            {
                // As the remove methods do for the last sink: every sink still listed is unadvised, the
                // connection point is released and both fields are cleared for a later Init.
                if (m_ConnectionPoint != null)
                {
                    foreach (_ISTIEventsEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                }
            }
        }

        /// <summary>
        /// All sixteen events of `_ISTIEventsEvents_Event` are forwarded here, one pair of
        /// accessors each, in the interface's order.
        /// </summary>
        event _ISTIEventsEvents_OnSTITradeUpdateMsgEventHandler _ISTIEventsEvents_Event.OnSTITradeUpdateMsg
        {
            add { add_OnSTITradeUpdateMsg(value); }
            remove { remove_OnSTITradeUpdateMsg(value); }
        }

        event _ISTIEventsEvents_OnSTIOrderUpdateMsgEventHandler _ISTIEventsEvents_Event.OnSTIOrderUpdateMsg
        {
            add { add_OnSTIOrderUpdateMsg(value); }
            remove { remove_OnSTIOrderUpdateMsg(value); }
        }

        event _ISTIEventsEvents_OnSTIOrderRejectMsgEventHandler _ISTIEventsEvents_Event.OnSTIOrderRejectMsg
        {
            add { add_OnSTIOrderRejectMsg(value); }
            remove { remove_OnSTIOrderRejectMsg(value); }
        }

        event _ISTIEventsEvents_OnSTIOrderConfirmMsgEventHandler _ISTIEventsEvents_Event.OnSTIOrderConfirmMsg
        {
            add { add_OnSTIOrderConfirmMsg(value); }
            remove { remove_OnSTIOrderConfirmMsg(value); }
        }

        event _ISTIEventsEvents_OnSTITradeUpdateEventHandler _ISTIEventsEvents_Event.OnSTITradeUpdate
        {
            add { add_OnSTITradeUpdate(value); }
            remove { remove_OnSTITradeUpdate(value); }
        }

        event _ISTIEventsEvents_OnSTIOrderUpdateEventHandler _ISTIEventsEvents_Event.OnSTIOrderUpdate
        {
            add { add_OnSTIOrderUpdate(value); }
            remove { remove_OnSTIOrderUpdate(value); }
        }

        event _ISTIEventsEvents_OnSTIOrderRejectEventHandler _ISTIEventsEvents_Event.OnSTIOrderReject
        {
            add { add_OnSTIOrderReject(value); }
            remove { remove_OnSTIOrderReject(value); }
        }

        event _ISTIEventsEvents_OnSTIOrderConfirmEventHandler _ISTIEventsEvents_Event.OnSTIOrderConfirm
        {
            add { add_OnSTIOrderConfirm(value); }
            remove { remove_OnSTIOrderConfirm(value); }
        }

        event _ISTIEventsEvents_OnSTIShutdownEventHandler _ISTIEventsEvents_Event.OnSTIShutdown
        {
            add { add_OnSTIShutdown(value); }
            remove { remove_OnSTIShutdown(value); }
        }

        event _ISTIEventsEvents_OnSTILinkSymChangeEventHandler _ISTIEventsEvents_Event.OnSTILinkSymChange
        {
            add { add_OnSTILinkSymChange(value); }
            remove { remove_OnSTILinkSymChange(value); }
        }

        event _ISTIEventsEvents_OnSTIDropEventHandler _ISTIEventsEvents_Event.OnSTIDrop
        {
            add { add_OnSTIDrop(value); }
            remove { remove_OnSTIDrop(value); }
        }

        event _ISTIEventsEvents_OnSTITradeUpdateXMLEventHandler _ISTIEventsEvents_Event.OnSTITradeUpdateXML
        {
            add { add_OnSTITradeUpdateXML(value); }
            remove { remove_OnSTITradeUpdateXML(value); }
        }

        event _ISTIEventsEvents_OnSTIOrderUpdateXMLEventHandler _ISTIEventsEvents_Event.OnSTIOrderUpdateXML
        {
            add { add_OnSTIOrderUpdateXML(value); }
            remove { remove_OnSTIOrderUpdateXML(value); }
        }

        event _ISTIEventsEvents_OnSTIOrderRejectXMLEventHandler _ISTIEventsEvents_Event.OnSTIOrderRejectXML
        {
            add { add_OnSTIOrderRejectXML(value); }
            remove { remove_OnSTIOrderRejectXML(value); }
        }

        event _ISTIEventsEvents_OnSTIOrderConfirmXMLEventHandler _ISTIEventsEvents_Event.OnSTIOrderConfirmXML
        {
            add { add_OnSTIOrderConfirmXML(value); }
            remove { remove_OnSTIOrderConfirmXML(value); }
        }

        /// <summary>
        /// Service disconnected has its own `add_`/`remove_` pair, separate from shutdown's, so
        /// removing one handler leaves the other subscribed.
        /// </summary>
        event _ISTIEventsEvents_OnSTIServiceDisconnectedEventHandler _ISTIEventsEvents_Event.OnSTIServiceDisconnected
        {
            add { add_OnSTIServiceDisconnected(value); }
            remove { remove_OnSTIServiceDisconnected(value); }
        }
    }

    internal sealed partial class _ISTIAcctMaintEvents_EventProvider
    {
        /// <summary>
        /// The account provider's release uses the same steps; a call after a completed one finds
        /// `m_ConnectionPoint` null and returns at once.
        /// </summary>
        private void ReleaseEventSinks()
        {
            lock (this)
            {
                // As the remove methods do for the last sink: every sink still listed is unadvised, the
                // connection point is released and both fields are cleared for a later Init.
                if (m_ConnectionPoint != null)
                {
                    foreach (_ISTIAcctMaintEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                }
            }
        }

        /// <summary>
        /// Three forwarders for the account events; like the others, they pass the delegate through
        /// unchanged.
        /// </summary>
        event _ISTIAcctMaintEvents_OnSTIAcctUpdateEventHandler _ISTIAcctMaintEvents_Event.OnSTIAcctUpdate
        {
            add { add_OnSTIAcctUpdate(value); }
            remove { remove_OnSTIAcctUpdate(value); }
        }

        event _ISTIAcctMaintEvents_OnSTIShutdownEventHandler _ISTIAcctMaintEvents_Event.OnSTIShutdown
        {
            add { add_OnSTIShutdown(value); }
            remove { remove_OnSTIShutdown(value); }
        }

        event _ISTIAcctMaintEvents_OnSTIAcctUpdateXMLEventHandler _ISTIAcctMaintEvents_Event.OnSTIAcctUpdateXML
        {
            add { add_OnSTIAcctUpdateXML(value); }
            remove { remove_OnSTIAcctUpdateXML(value); }
        }
    }
}
