// Stands in for: the trading platform itself, the running application behind its COM objects. It
// knows quotes and positions (given at run time through SetQuote and SetPosition), sends them to
// the objects that asked for them, and can shut down and start again.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;
using System.Runtime.InteropServices;

namespace BraveNex
{
    public static class STIPlatform
    {
        static readonly object gate = new object();
        static bool running = true;
        static int run = 1;
        static readonly List<STIObject> live = new List<STIObject>();
        static readonly List<STIObject> made = new List<STIObject>();
        static readonly Dictionary<string, Dictionary<string, string>> quotes =
            new Dictionary<string, Dictionary<string, string>>(StringComparer.OrdinalIgnoreCase);
        static readonly List<object> positions = new List<object>();   // boxed records, in the order first given
        static readonly string[] mdxFields = { "fIndicatorHigh", "fIndicatorLow", "nImbalance", "nMdxMsgType" };

        /// <summary>Chosen platform-wide by STIApp.SetModeXML: events go out as XML, or as records.</summary>
        internal static volatile bool XmlMode;

        /// <summary>
        /// Gives a quote: "field=value" pairs by field name of structSTIQuoteSnap or structSTIQuoteUpdate
        /// (invariant culture). The platform keeps each symbol's snapshot fields. A registered symbol's first
        /// quote goes out as a snapshot, later ones as updates holding only the fields given. A quote
        /// with fIndicatorHigh, fIndicatorLow, nImbalance or nMdxMsgType is an indicator or imbalance
        /// message instead: an update to every object registered for those of all symbols.
        /// </summary>
        public static void SetQuote(string symbol, params string[] fieldValues)
        {
            var given = Parse(fieldValues, typeof(structSTIQuoteSnap), typeof(structSTIQuoteUpdate));
            bool mdx = Array.Exists(mdxFields, given.ContainsKey);
            var outbox = new List<Action>();
            lock (gate)
            {
                Dictionary<string, string> known;
                if (!quotes.TryGetValue(symbol, out known))
                    quotes.Add(symbol, known = new Dictionary<string, string>());
                foreach (var f in given)
                    if (typeof(structSTIQuoteSnap).GetField(f.Key) != null)
                        known[f.Key] = f.Value;
                foreach (STIObject o in live)
                    (o as STIQuoteClass)?.OnQuote(symbol, given, mdx, outbox);
            }
            Deliver(outbox);
        }

        /// <summary>
        /// Gives a position: "field=value" pairs by field name of structSTIPositionUpdate. The platform
        /// keeps it by account, symbol and instrument; later calls change only the fields given. Each
        /// change goes out as an update to every object registered for positions.
        /// </summary>
        public static void SetPosition(string account, string symbol, string instrument, params string[] fieldValues)
        {
            var given = Parse(fieldValues, typeof(structSTIPositionUpdate));
            var outbox = new List<Action>();
            lock (gate)
            {
                object box = FindPosition(symbol, instrument, account);
                if (box == null)
                {
                    positions.Add(box = new structSTIPositionUpdate { bstrAcct = account, bstrSym = symbol, bstrInstrument = instrument });
                }
                Fill(box, given);
                var update = (structSTIPositionUpdate)box;
                update.bMsgSnapShot = 0;
                update.bLast = 0;
                foreach (STIObject o in live)
                    (o as STIPositionClass)?.OnPosition(update, outbox);
            }
            Deliver(outbox);
        }

        /// <summary>
        /// Marks the platform down, then raises OnSTIShutdown on every live object's sinks. Those
        /// objects stay dead; constructing new ones fails until Start.
        /// </summary>
        public static void Shutdown()
        {
            STIObject[] dying;
            lock (gate)
            {
                if (!running)
                    return;
                running = false;
                dying = live.ToArray();
                live.Clear();
            }
            foreach (STIObject o in dying)
                o.RaiseShutdown();
        }

        /// <summary>Brings the platform back (records mode); the quotes and positions given stay known.</summary>
        public static void Start()
        {
            lock (gate)
            {
                if (running)
                    return;
                running = true;
                run++;
                XmlMode = false;
            }
        }

        internal static int Join(STIObject o)
        {
            lock (gate)
            {
                if (!running)
                    throw new COMException("Server execution failed", unchecked((int)0x80080005));
                live.Add(o);
                made.Add(o);
                return run;
            }
        }

        // Mono finalizes a connection point's wrapper and the quote provider in no fixed order, and
        // the provider's finalizer then unadvises through a dead wrapper, which aborts Mono. So every
        // object made stays reachable, and at exit its providers are disposed first, as the runtime
        // disposes a COM object's providers when it releases the object (at process exit, or at unload of
        // a test runner's domain).
        static STIPlatform()
        {
            EventHandler disposeAll = (sender, e) =>
            {
                STIObject[] all;
                lock (gate)
                    all = made.ToArray();
                foreach (STIObject o in all)
                    o.Dispose();
            };
            AppDomain.CurrentDomain.ProcessExit += disposeAll;
            AppDomain.CurrentDomain.DomainUnload += disposeAll;
        }

        internal static bool IsCurrent(int objectRun)
        {
            lock (gate) return running && objectRun == run;
        }

        internal static void Locked(Action a)
        {
            lock (gate) a();
        }

        internal static void Deliver(List<Action> outbox)
        {
            foreach (Action a in outbox)
                a();
        }

        /// <summary>A snapshot of every field known for the symbol, strings empty when unknown.</summary>
        internal static structSTIQuoteSnap Snapshot(string symbol, string exch)
        {
            object box = Record(typeof(structSTIQuoteSnap));
            Fill(box, quotes[symbol]);
            var snap = (structSTIQuoteSnap)box;
            snap.bstrSymbol = symbol;
            snap.bstrExch = exch;
            return snap;
        }

        /// <summary>Whether any snapshot field of the symbol is known (indicator messages alone are not a quote).</summary>
        internal static bool KnowsQuote(string symbol)
        {
            Dictionary<string, string> known;
            return quotes.TryGetValue(symbol, out known) && known.Count > 0;
        }

        internal static structSTIQuoteUpdate Update(string symbol, Dictionary<string, string> given)
        {
            object box = Record(typeof(structSTIQuoteUpdate));
            Fill(box, given);
            var update = (structSTIQuoteUpdate)box;
            update.bstrSymbol = symbol;
            return update;
        }

        /// <summary>Every known position as a snapshot, the last one marked.</summary>
        internal static List<structSTIPositionUpdate> PositionSnapshots()
        {
            var all = positions.ConvertAll(p => (structSTIPositionUpdate)p);
            for (int i = 0; i < all.Count; i++)
            {
                var p = all[i];
                p.bMsgSnapShot = 1;
                p.bLast = (short)(i == all.Count - 1 ? 1 : 0);
                all[i] = p;
            }
            return all;
        }

        internal static object FindPosition(string symbol, string instrument, string account)
        {
            return positions.Find(b =>
            {
                var p = (structSTIPositionUpdate)b;
                return Same(p.bstrAcct, account) && Same(p.bstrSym, symbol) && Same(p.bstrInstrument, instrument);
            });
        }

        internal static bool Same(string a, string b) { return string.Equals(a, b, StringComparison.OrdinalIgnoreCase); }

        static object Record(Type t)
        {
            object box = Activator.CreateInstance(t);
            foreach (FieldInfo f in t.GetFields())
                if (f.FieldType == typeof(string))
                    f.SetValue(box, "");
            return box;
        }

        static void Fill(object box, Dictionary<string, string> values)
        {
            foreach (var v in values)
            {
                FieldInfo f = box.GetType().GetField(v.Key);
                if (f != null)
                    f.SetValue(box, Convert.ChangeType(v.Value, f.FieldType, CultureInfo.InvariantCulture));
            }
        }

        static Dictionary<string, string> Parse(string[] fieldValues, params Type[] recordTypes)
        {
            var given = new Dictionary<string, string>();
            foreach (string pair in fieldValues)
            {
                int eq = pair.IndexOf('=');
                string name = eq > 0 ? pair.Substring(0, eq) : pair;
                FieldInfo f = null;
                foreach (Type t in recordTypes)
                    f = f ?? t.GetField(name);
                if (eq <= 0 || f == null)
                    throw new ArgumentException("Not a field=value pair of " + recordTypes[0].Name + ": " + pair);
                string value = pair.Substring(eq + 1);
                Convert.ChangeType(value, f.FieldType, CultureInfo.InvariantCulture);   // throws FormatException early
                given[name] = value;
            }
            return given;
        }
    }
}
