/*
 * Describes a small marshaled record of two BStr strings, a short and an int in declaration order.
 */
using System;
using System.Runtime.InteropServices;

namespace BraveNex
{

    #region STIQuoteRegExStruct
    [Guid(   "5D4A5559-619F-48AB-8E64-0CAB14A92F6F" )]
    [StructLayout( LayoutKind.Sequential, CharSet = CharSet.Unicode, Pack = 8 )]
    public struct structSTIQuoteRegEx
    {
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrSymbol;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrExch;
            /// <summary>
            /// Two padding bytes follow bReg, so nUpdateID sits at 20 with 8-byte pointers or at 12
            /// with 4-byte ones.
            /// </summary>
            public   short              bReg;
            public int                  nUpdateID;
    } // STIQuoteRegExStruct
	#endregion STIQuoteRegExStruct
    
}
