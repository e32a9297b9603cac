using System.Runtime.InteropServices;

namespace BraveNex
{
    /// <summary>
    /// Quote requests: a symbol on an exchange, market-data indicator messages, and dropping every
    /// registration of this object.
    /// </summary>
    public interface ISTIQuote
    {
        void RegisterQuote([MarshalAs(UnmanagedType.BStr), In] string bstrSymbol, [MarshalAs(UnmanagedType.BStr), In] string bstrExch);

        void RegisterMdxEx([In] ref structSTIMdxRegEx pStruct);

        void DeRegisterAllQuotes();
    }
}
