// Stands in for: the trading platform's quote object (coclass STIQuote): symbol registrations,
// market-data indicator and imbalance messages, and the quote events.
using System;
using System.Collections.Generic;

namespace BraveNex
{
    public class STIQuoteClass : STIObject, STIQuote
    {
        sealed class Registration
        {
            internal string Symbol, Exch;
            internal bool Snapped;
        }

        readonly List<Registration> registrations = new List<Registration>();
        bool mdx;

        public STIQuoteClass() : base(typeof(_ISTIQuoteEvents)) { }

        /// <summary>A snapshot goes out at once when the platform knows the symbol, else with its first quote.</summary>
        public void RegisterQuote(string bstrSymbol, string bstrExch)
        {
            CheckAlive();
            var outbox = new List<Action>();
            STIPlatform.Locked(() =>
            {
                var r = registrations.Find(x => STIPlatform.Same(x.Symbol, bstrSymbol) && STIPlatform.Same(x.Exch, bstrExch));
                if (r == null)
                    registrations.Add(r = new Registration { Symbol = bstrSymbol, Exch = bstrExch });
                r.Snapped = STIPlatform.KnowsQuote(bstrSymbol);
                if (r.Snapped)
                    outbox.Add(SendSnap(STIPlatform.Snapshot(bstrSymbol, bstrExch)));
            });
            STIPlatform.Deliver(outbox);
        }

        /// <summary>With bReg and bAllSyms set, indicator and imbalance messages of every symbol come here.</summary>
        public void RegisterMdxEx(ref structSTIMdxRegEx pStruct)
        {
            CheckAlive();
            bool on = pStruct.bReg != 0 && pStruct.bAllSyms != 0;
            STIPlatform.Locked(() => mdx = on);
        }

        public void DeRegisterAllQuotes()
        {
            CheckAlive();
            STIPlatform.Locked(() =>
            {
                registrations.Clear();
                mdx = false;
            });
        }

        /// <summary>Called by the platform, under its lock, for every quote given.</summary>
        internal void OnQuote(string symbol, Dictionary<string, string> given, bool isMdx, List<Action> outbox)
        {
            if (isMdx)
            {
                if (!mdx)
                    return;
                var update = STIPlatform.Update(symbol, given);
                if (given.ContainsKey("fIndicatorHigh") || given.ContainsKey("fIndicatorLow"))
                    update.bValidIndicators = 1;
                if (given.ContainsKey("nImbalance") && !given.ContainsKey("nMdxMsgType"))
                    update.nMdxMsgType = 1;
                outbox.Add(SendUpdate(update));
                return;
            }
            foreach (Registration r in registrations)
            {
                if (!STIPlatform.Same(r.Symbol, symbol))
                    continue;
                if (r.Snapped)
                {
                    var update = STIPlatform.Update(r.Symbol, given);
                    update.bstrExch = r.Exch;
                    outbox.Add(SendUpdate(update));
                }
                else
                {
                    r.Snapped = true;
                    outbox.Add(SendSnap(STIPlatform.Snapshot(r.Symbol, r.Exch)));
                }
            }
        }

        Action SendSnap(structSTIQuoteSnap snap) { return () => Send(typeof(_ISTIQuoteEvents), "OnSTIQuoteSnap", snap); }

        Action SendUpdate(structSTIQuoteUpdate update) { return () => Send(typeof(_ISTIQuoteEvents), "OnSTIQuoteUpdate", update); }

        _ISTIQuoteEvents_Event E { get { return Events<_ISTIQuoteEvents_Event>(); } }

        event _ISTIQuoteEvents_OnSTIQuoteUpdateEventHandler _ISTIQuoteEvents_Event.OnSTIQuoteUpdate { add { E.OnSTIQuoteUpdate += value; } remove { E.OnSTIQuoteUpdate -= value; } }
        event _ISTIQuoteEvents_OnSTIQuoteSnapEventHandler _ISTIQuoteEvents_Event.OnSTIQuoteSnap { add { E.OnSTIQuoteSnap += value; } remove { E.OnSTIQuoteSnap -= value; } }
        event _ISTIQuoteEvents_OnSTIShutdownEventHandler _ISTIQuoteEvents_Event.OnSTIShutdown { add { E.OnSTIShutdown += value; } remove { E.OnSTIShutdown -= value; } }
        event _ISTIQuoteEvents_OnSTIQuoteRqstEventHandler _ISTIQuoteEvents_Event.OnSTIQuoteRqst { add { E.OnSTIQuoteRqst += value; } remove { E.OnSTIQuoteRqst -= value; } }
        event _ISTIQuoteEvents_OnSTIGreeksUpdateEventHandler _ISTIQuoteEvents_Event.OnSTIGreeksUpdate { add { E.OnSTIGreeksUpdate += value; } remove { E.OnSTIGreeksUpdate -= value; } }
        event _ISTIQuoteEvents_OnSTINewsUpdateEventHandler _ISTIQuoteEvents_Event.OnSTINewsUpdate { add { E.OnSTINewsUpdate += value; } remove { E.OnSTINewsUpdate -= value; } }
        event _ISTIQuoteEvents_OnSTIQuoteUpdateXMLEventHandler _ISTIQuoteEvents_Event.OnSTIQuoteUpdateXML { add { E.OnSTIQuoteUpdateXML += value; } remove { E.OnSTIQuoteUpdateXML -= value; } }
        event _ISTIQuoteEvents_OnSTIQuoteSnapXMLEventHandler _ISTIQuoteEvents_Event.OnSTIQuoteSnapXML { add { E.OnSTIQuoteSnapXML += value; } remove { E.OnSTIQuoteSnapXML -= value; } }
        event _ISTIQuoteEvents_OnSTIQuoteRqstXMLEventHandler _ISTIQuoteEvents_Event.OnSTIQuoteRqstXML { add { E.OnSTIQuoteRqstXML += value; } remove { E.OnSTIQuoteRqstXML -= value; } }
        event _ISTIQuoteEvents_OnSTIGreeksUpdateXMLEventHandler _ISTIQuoteEvents_Event.OnSTIGreeksUpdateXML { add { E.OnSTIGreeksUpdateXML += value; } remove { E.OnSTIGreeksUpdateXML -= value; } }
        event _ISTIQuoteEvents_OnSTINewsUpdateXMLEventHandler _ISTIQuoteEvents_Event.OnSTINewsUpdateXML { add { E.OnSTINewsUpdateXML += value; } remove { E.OnSTINewsUpdateXML -= value; } }
        event _ISTIQuoteEvents_OnSTIL2UpdateEventHandler _ISTIQuoteEvents_Event.OnSTIL2Update { add { E.OnSTIL2Update += value; } remove { E.OnSTIL2Update -= value; } }
        event _ISTIQuoteEvents_OnSTIL2UpdateXMLEventHandler _ISTIQuoteEvents_Event.OnSTIL2UpdateXML { add { E.OnSTIL2UpdateXML += value; } remove { E.OnSTIL2UpdateXML -= value; } }
        event _ISTIQuoteEvents_OnSTIL2ReplyEventHandler _ISTIQuoteEvents_Event.OnSTIL2Reply { add { E.OnSTIL2Reply += value; } remove { E.OnSTIL2Reply -= value; } }
        event _ISTIQuoteEvents_OnSTIL2ReplyXMLEventHandler _ISTIQuoteEvents_Event.OnSTIL2ReplyXML { add { E.OnSTIL2ReplyXML += value; } remove { E.OnSTIL2ReplyXML -= value; } }
        event _ISTIQuoteEvents_OnSTIScannerUpdateEventHandler _ISTIQuoteEvents_Event.OnSTIScannerUpdate { add { E.OnSTIScannerUpdate += value; } remove { E.OnSTIScannerUpdate -= value; } }
        event _ISTIQuoteEvents_OnSTIScannerUpdateXMLEventHandler _ISTIQuoteEvents_Event.OnSTIScannerUpdateXML { add { E.OnSTIScannerUpdateXML += value; } remove { E.OnSTIScannerUpdateXML -= value; } }
    }
}
