// Stands in for: the trading platform's position object (coclass STIPosition): every position as a
// snapshot and then each change, one position on request, and the position events.
using System;
using System.Collections.Generic;

namespace BraveNex
{
    public class STIPositionClass : STIObject, STIPosition
    {
        bool registered;

        public STIPositionClass() : base(typeof(_ISTIPositionEvents)) { }

        /// <summary>Sends every known position as a snapshot (bLast on the final one), then each change as an update.</summary>
        public void RegisterForPositions()
        {
            CheckAlive();
            var outbox = new List<Action>();
            STIPlatform.Locked(() =>
            {
                registered = true;
                foreach (structSTIPositionUpdate p in STIPlatform.PositionSnapshots())
                    outbox.Add(SendPosition(p));
            });
            STIPlatform.Deliver(outbox);
        }

        public void DeRegisterPositions()
        {
            CheckAlive();
            STIPlatform.Locked(() => registered = false);
        }

        /// <summary>The known position, or an empty record (account and symbol null).</summary>
        public structSTIPositionUpdate GetPositionInfoStruct(string bstrSym, string bstrInstrument, string bstrAcct)
        {
            CheckAlive();
            object box = null;
            STIPlatform.Locked(() => box = STIPlatform.FindPosition(bstrSym, bstrInstrument, bstrAcct));
            return box == null ? new structSTIPositionUpdate() : (structSTIPositionUpdate)box;
        }

        /// <summary>Called by the platform, under its lock, for every position change.</summary>
        internal void OnPosition(structSTIPositionUpdate update, List<Action> outbox)
        {
            if (registered)
                outbox.Add(SendPosition(update));
        }

        Action SendPosition(structSTIPositionUpdate p) { return () => Send(typeof(_ISTIPositionEvents), "OnSTIPositionUpdate", p); }

        _ISTIPositionEvents_Event Provider { get { return Events<_ISTIPositionEvents_Event>(); } }

        event _ISTIPositionEvents_OnSTIPositionUpdateEventHandler _ISTIPositionEvents_Event.OnSTIPositionUpdate { add { Provider.OnSTIPositionUpdate += value; } remove { Provider.OnSTIPositionUpdate -= value; } }
        event _ISTIPositionEvents_OnSTIShutdownEventHandler _ISTIPositionEvents_Event.OnSTIShutdown { add { Provider.OnSTIShutdown += value; } remove { Provider.OnSTIShutdown -= value; } }
        event _ISTIPositionEvents_OnSTIPositionUpdateXMLEventHandler _ISTIPositionEvents_Event.OnSTIPositionUpdateXML { add { Provider.OnSTIPositionUpdateXML += value; } remove { Provider.OnSTIPositionUpdateXML -= value; } }
    }
}
