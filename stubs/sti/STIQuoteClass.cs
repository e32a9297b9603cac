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

        _ISTIQuoteEvents_Event Provider { get { return Events<_ISTIQuoteEvents_Event>(); } }

        event _ISTIQuoteEvents_OnSTIQuoteUpdateEventHandler _ISTIQuoteEvents_Event.OnSTIQuoteUpdate { add { Provider.OnSTIQuoteUpdate += value; } remove { Provider.OnSTIQuoteUpdate -= value; } }
        event _ISTIQuoteEvents_OnSTIQuoteSnapEventHandler _ISTIQuoteEvents_Event.OnSTIQuoteSnap { add { Provider.OnSTIQuoteSnap += value; } remove { Provider.OnSTIQuoteSnap -= value; } }
        event _ISTIQuoteEvents_OnSTIShutdownEventHandler _ISTIQuoteEvents_Event.OnSTIShutdown { add { Provider.OnSTIShutdown += value; } remove { Provider.OnSTIShutdown -= value; } }
        event _ISTIQuoteEvents_OnSTIQuoteRqstEventHandler _ISTIQuoteEvents_Event.OnSTIQuoteRqst { add { Provider.OnSTIQuoteRqst += value; } remove { Provider.OnSTIQuoteRqst -= value; } }
        event _ISTIQuoteEvents_OnSTIGreeksUpdateEventHandler _ISTIQuoteEvents_Event.OnSTIGreeksUpdate { add { Provider.OnSTIGreeksUpdate += value; } remove { Provider.OnSTIGreeksUpdate -= value; } }
        event _ISTIQuoteEvents_OnSTINewsUpdateEventHandler _ISTIQuoteEvents_Event.OnSTINewsUpdate { add { Provider.OnSTINewsUpdate += value; } remove { Provider.OnSTINewsUpdate -= value; } }
        event _ISTIQuoteEvents_OnSTIQuoteUpdateXMLEventHandler _ISTIQuoteEvents_Event.OnSTIQuoteUpdateXML { add { Provider.OnSTIQuoteUpdateXML += value; } remove { Provider.OnSTIQuoteUpdateXML -= value; } }
        event _ISTIQuoteEvents_OnSTIQuoteSnapXMLEventHandler _ISTIQuoteEvents_Event.OnSTIQuoteSnapXML { add { Provider.OnSTIQuoteSnapXML += value; } remove { Provider.OnSTIQuoteSnapXML -= value; } }
        event _ISTIQuoteEvents_OnSTIQuoteRqstXMLEventHandler _ISTIQuoteEvents_Event.OnSTIQuoteRqstXML { add { Provider.OnSTIQuoteRqstXML += value; } remove { Provider.OnSTIQuoteRqstXML -= value; } }
        event _ISTIQuoteEvents_OnSTIGreeksUpdateXMLEventHandler _ISTIQuoteEvents_Event.OnSTIGreeksUpdateXML { add { Provider.OnSTIGreeksUpdateXML += value; } remove { Provider.OnSTIGreeksUpdateXML -= value; } }
        event _ISTIQuoteEvents_OnSTINewsUpdateXMLEventHandler _ISTIQuoteEvents_Event.OnSTINewsUpdateXML { add { Provider.OnSTINewsUpdateXML += value; } remove { Provider.OnSTINewsUpdateXML -= value; } }
        event _ISTIQuoteEvents_OnSTIL2UpdateEventHandler _ISTIQuoteEvents_Event.OnSTIL2Update { add { Provider.OnSTIL2Update += value; } remove { Provider.OnSTIL2Update -= value; } }
        event _ISTIQuoteEvents_OnSTIL2UpdateXMLEventHandler _ISTIQuoteEvents_Event.OnSTIL2UpdateXML { add { Provider.OnSTIL2UpdateXML += value; } remove { Provider.OnSTIL2UpdateXML -= value; } }
        event _ISTIQuoteEvents_OnSTIL2ReplyEventHandler _ISTIQuoteEvents_Event.OnSTIL2Reply { add { Provider.OnSTIL2Reply += value; } remove { Provider.OnSTIL2Reply -= value; } }
        event _ISTIQuoteEvents_OnSTIL2ReplyXMLEventHandler _ISTIQuoteEvents_Event.OnSTIL2ReplyXML { add { Provider.OnSTIL2ReplyXML += value; } remove { Provider.OnSTIL2ReplyXML -= value; } }
        event _ISTIQuoteEvents_OnSTIScannerUpdateEventHandler _ISTIQuoteEvents_Event.OnSTIScannerUpdate { add { Provider.OnSTIScannerUpdate += value; } remove { Provider.OnSTIScannerUpdate -= value; } }
        event _ISTIQuoteEvents_OnSTIScannerUpdateXMLEventHandler _ISTIQuoteEvents_Event.OnSTIScannerUpdateXML { add { Provider.OnSTIScannerUpdateXML += value; } remove { Provider.OnSTIScannerUpdateXML -= value; } }
    }
}
