// The BraveNex example: a client of the trading platform. It subscribes handlers to events of the
// five event interfaces through their `_Event` interfaces, lets the platform (here its stand-in)
// raise them, prints what each handler got, then unsubscribes and disposes.
using System;
using System.IO;
using System.Xml.Serialization;
using BraveNex;

static class Program
{
    /// <summary>
    /// Builds a new XmlSerializer on every call and deserializes the whole string into T; malformed
    /// XML or a root element that does not match T makes Deserialize throw
    /// InvalidOperationException.
    /// </summary>
    static T FromXml<T>(string xml) => (T)new XmlSerializer(typeof(T)).Deserialize(new StringReader(xml));

    static void Main()
    {
        // Each handler below is stored in a variable because removing a delegate with -= needs the
        // same instance that was added with +=; a fresh lambda at removal time would remove
        // nothing.
        STIApp app = new STIAppClass();
        STIQuote quote = new STIQuoteClass();
        STIPosition position = new STIPositionClass();
        var source = new STIEventSource();

        // Quotes: a snapshot, then updates, as records and as XML; then an indicator message.
        _ISTIQuoteEvents_OnSTIQuoteSnapEventHandler onSnap = (ref structSTIQuoteSnap s) =>
            Console.WriteLine($"quote snapshot     {s.bstrSymbol}.{s.bstrExch} last {s.fLastPrice} bid {s.nBidSize}@{s.fBidPrice} {s.bstrCompanyName}");
        _ISTIQuoteEvents_OnSTIQuoteUpdateEventHandler onUpdate = (ref structSTIQuoteUpdate u) =>
            Console.WriteLine($"quote update       {u.bstrSymbol}.{u.bstrExch} last {u.fLastPrice}");
        _ISTIQuoteEvents_OnSTIQuoteUpdateXMLEventHandler onUpdateXml = (ref string x) =>
        {
            var u = FromXml<structSTIQuoteUpdate>(x);
            // The indicator range is appended only when bValidIndicators is nonzero: with Low 10.1
            // and High 10.5 the line ends " indicators 10.1-10.5", and with 0 nothing is appended.
            Console.WriteLine($"quote update XML   {u.bstrSymbol}.{u.bstrExch} last {u.fLastPrice} size {u.nLastSize}" +
                (u.bValidIndicators != 0 ? $" indicators {u.fIndicatorLow}-{u.fIndicatorHigh}" : ""));
        };
        _ISTIQuoteEvents_OnSTIShutdownEventHandler onQuoteShutdown = () => Console.WriteLine("quote shutdown");
        quote.OnSTIQuoteSnap += onSnap;
        quote.OnSTIQuoteUpdate += onUpdate;
        quote.OnSTIQuoteUpdateXML += onUpdateXml;
        quote.OnSTIShutdown += onQuoteShutdown;
        app.SetModeXML(false);
        STIPlatform.SetQuote("ACME", "fLastPrice=51.25", "fBidPrice=51.2", "nBidSize=300", "bstrCompanyName=Acme Corp");
        // ACME's data is set before this registration and changed after it, so the calls on either
        // side of RegisterQuote run in different states.
        quote.RegisterQuote("ACME", "*");
        STIPlatform.SetQuote("ACME", "fLastPrice=51.3");
        app.SetModeXML(true);
        STIPlatform.SetQuote("ACME", "fLastPrice=51.35", "nLastSize=200");
        // bAllSyms is 1 here, and XYZ is never passed to RegisterQuote; its indicator fields are
        // set only after this registration.
        var mdx = new structSTIMdxRegEx { bReg = 1, bAllSyms = 1, bstrExchanges = "", bstrMsgTypes = "" };
        quote.RegisterMdxEx(ref mdx);
        STIPlatform.SetQuote("XYZ", "fIndicatorHigh=10.5", "fIndicatorLow=10.1");

        // Positions: every known position as a snapshot, then a change, as XML and as a record.
        _ISTIPositionEvents_OnSTIPositionUpdateXMLEventHandler onPositionXml = (ref string x) =>
        {
            var p = FromXml<structSTIPositionUpdate>(x);
            Console.WriteLine($"position XML       {p.bstrAcct} {p.bstrSym} {p.bstrInstrument} bot {p.nSharesBot} cost {p.fPositionCost} snapshot {p.bMsgSnapShot} last {p.bLast}");
        };
        _ISTIPositionEvents_OnSTIPositionUpdateEventHandler onPosition = (ref structSTIPositionUpdate p) =>
            Console.WriteLine($"position update    {p.bstrAcct} {p.bstrSym} {p.bstrInstrument} bot {p.nSharesBot} sld {p.nSharesSld} snapshot {p.bMsgSnapShot}");
        _ISTIPositionEvents_OnSTIShutdownEventHandler onPositionShutdown = () => Console.WriteLine("position shutdown");
        position.OnSTIPositionUpdateXML += onPositionXml;
        position.OnSTIPositionUpdate += onPosition;
        position.OnSTIShutdown += onPositionShutdown;
        // The position is set before RegisterForPositions and changed after it, matching the
        // ordering used for quotes.
        STIPlatform.SetPosition("ACCT1", "ACME", "E", "nSharesBot=100", "fPositionCost=-5125");
        position.RegisterForPositions();
        app.SetModeXML(false);
        STIPlatform.SetPosition("ACCT1", "ACME", "E", "nSharesSld=40");

        // Book, orders and trades, account maintenance: raised by the event source.
        var book = source.Events<_ISTIBookEvents_Event>();
        var orders = source.Events<_ISTIEventsEvents_Event>();
        var accounts = source.Events<_ISTIAcctMaintEvents_Event>();
        // These handlers are inline lambdas with no variable holding them, so they cannot be
        // removed one by one with -=.
        book.OnSTIBookUpdate += (ref structSTIBookUpdate b) => Console.WriteLine($"book update        {b.bstrSymbol} {b.bstrSide} {b.nQty}@{b.fPrice}");
        // Only the runtime type name of the message is printed, not its contents.
        orders.OnSTITradeUpdateMsg += m => Console.WriteLine($"trade message      {m.GetType().Name}");
        orders.OnSTIOrderUpdateXML += (ref string x) => Console.WriteLine($"order update XML   {x}");
        accounts.OnSTIAcctUpdate += (ref structSTIAcctUpdate a) => Console.WriteLine($"account update     {a.bstrAcct} day BP {a.fDayBp}");
        book.OnSTIShutdown += () => Console.WriteLine("book shutdown");
        orders.OnSTIShutdown += () => Console.WriteLine("orders shutdown");
        accounts.OnSTIShutdown += () => Console.WriteLine("account shutdown");
        // Raise names the event by interface type and member name as a string, so the compiler
        // does not check the name; it must match the member on the interface exactly.
        source.Raise(typeof(_ISTIBookEvents), "OnSTIBookUpdate", new structSTIBookUpdate { bstrSymbol = "ACME", bstrSide = "B", nQty = 500, fPrice = 51.2 });
        source.Raise(typeof(_ISTIEventsEvents), "OnSTITradeUpdateMsg", new STITradeUpdateMsg());
        source.Raise(typeof(_ISTIEventsEvents), "OnSTIOrderUpdateXML", "<Order Sym=\"ACME\" Qty=\"100\"/>");
        source.Raise(typeof(_ISTIAcctMaintEvents), "OnSTIAcctUpdate", new structSTIAcctUpdate { bstrAcct = "ACCT1", fDayBp = 250000 });

        // Shutdown reaches every live object's sinks.
        STIPlatform.Shutdown();

        // Unsubscribe: the last removal on a connection point releases it. Dispose unadvises the rest.
        quote.OnSTIQuoteSnap -= onSnap;
        quote.OnSTIQuoteUpdate -= onUpdate;
        quote.OnSTIQuoteUpdateXML -= onUpdateXml;
        quote.OnSTIShutdown -= onQuoteShutdown;
        position.OnSTIPositionUpdateXML -= onPositionXml;
        position.OnSTIPositionUpdate -= onPosition;
        position.OnSTIShutdown -= onPositionShutdown;
        // The event source is disposed before the quote and position objects.
        source.Dispose();
        ((IDisposable)quote).Dispose();
        ((IDisposable)position).Dispose();
        // The counts are read after every removal and disposal, so they report the state those
        // steps left behind. The casts to STIObject throw InvalidCastException if an object does
        // not derive from it.
        Console.WriteLine($"quote sinks {((STIObject)quote).SinkCount(typeof(_ISTIQuoteEvents))}, released {((STIObject)quote).ConnectionPointReleases(typeof(_ISTIQuoteEvents))}; " +
            $"position sinks {((STIObject)position).SinkCount(typeof(_ISTIPositionEvents))}, released {((STIObject)position).ConnectionPointReleases(typeof(_ISTIPositionEvents))}; " +
            $"book sinks {source.SinkCount(typeof(_ISTIBookEvents))}, released {source.ConnectionPointReleases(typeof(_ISTIBookEvents))}");
        // Start is called only after every object has been disposed, so there are no subscriptions
        // left when it runs.
        STIPlatform.Start();
    }
}
