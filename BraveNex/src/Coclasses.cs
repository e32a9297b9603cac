namespace BraveNex
{
    /// <summary>
    /// The coclass interfaces: a client declares its variables with these, and the platform's
    /// classes behind them implement the requests together with the events.
    /// </summary>
    public interface STIApp : ISTIApp
    {
    }

    public interface STIQuote : ISTIQuote, _ISTIQuoteEvents_Event
    {
    }

    public interface STIPosition : ISTIPosition, _ISTIPositionEvents_Event
    {
    }
}
