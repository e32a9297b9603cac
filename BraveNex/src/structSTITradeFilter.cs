/*
 * Describes a marshaled record of three BStr strings and nothing else, so it has no padding: 24
 * bytes with 8-byte pointers, 12 with 4-byte ones.
 */
using System;
using System.Runtime.InteropServices;


namespace BraveNex
{

    #region STITradeFilterStruct
    [Guid(   "5D4A5556-619F-48AB-8E64-0CAB14A92F6F" )]
    [StructLayout( LayoutKind.Sequential, CharSet = CharSet.Unicode, Pack = 8 )]
    public struct structSTITradeFilter
    {
            /// <summary>
            /// A null string field marshals as a null BSTR.
            /// </summary>
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrInstrument;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrSymbol;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrAccount;
    } // STITradeFilterStruct
	#endregion STITradeFilterStruct
    
}
