// Stands in for: any of the trading platform's event-sourcing COM objects (quotes, positions, book,
// orders and trades, account maintenance), for raising any of their events by name.
using System;

namespace BraveNex
{
    public sealed class STIEventSource : STIObject
    {
        public STIEventSource()
            : base(typeof(_ISTIQuoteEvents), typeof(_ISTIPositionEvents), typeof(_ISTIBookEvents),
                   typeof(_ISTIEventsEvents), typeof(_ISTIAcctMaintEvents)) { }

        /// <summary>
        /// Calls method of eventInterface (e.g. typeof(_ISTIBookEvents), "OnSTIBookUpdate") on every
        /// advised sink with args: a record for a by-ref record, an XML string, a message object, or none.
        /// </summary>
        public void Raise(Type eventInterface, string method, params object[] args)
        {
            CheckAlive();
            RaiseEvent(eventInterface, method, args);
        }
    }
}
