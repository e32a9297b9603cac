/*
 * Describes a marshaled record of three BStr strings, an int and a trailing short in declaration
 * order.
 */
using System;
using System.Runtime.InteropServices;

namespace BraveNex
{

    #region STIQuoteRqstStruct
    [Guid(   "5D4A5551-619F-48AB-8E64-0CAB14A92F6F" )]
    [StructLayout( LayoutKind.Sequential, CharSet = CharSet.Unicode, Pack = 8 )]
    public struct structSTIQuoteRqst
    {
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrSymbol;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrExch;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrInst;
            public int                  nLevel;
            /// <summary>
            /// bReg sits at 28 or 16; the size rounds to 32 with 8-byte pointers and to 20 with
            /// 4-byte ones, where nothing needs 8-byte alignment.
            /// </summary>
            public   short              bReg;
    } // STIQuoteRqstStruct
	#endregion STIQuoteRqstStruct
    
}
