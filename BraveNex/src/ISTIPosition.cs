using System.Runtime.InteropServices;

namespace BraveNex
{
    /// <summary>
    /// Position requests: every position as a snapshot and then each change, or one position by
    /// symbol, instrument and account.
    /// </summary>
    public interface ISTIPosition
    {
        void RegisterForPositions();

        void DeRegisterPositions();

        structSTIPositionUpdate GetPositionInfoStruct([MarshalAs(UnmanagedType.BStr), In] string bstrSym, [MarshalAs(UnmanagedType.BStr), In] string bstrInstrument, [MarshalAs(UnmanagedType.BStr), In] string bstrAcct);
    }
}
