/*
 * Describes a marshaled record of two BStr strings, an int and a short in declaration order.
 */
using System;
using System.Runtime.InteropServices;

namespace BraveNex
{

    #region STISymbolControlStruct
    [Guid(   "5D4A5565-619F-48AB-8E64-0CAB14A92F6F" )]
    [StructLayout( LayoutKind.Sequential, CharSet = CharSet.Unicode, Pack = 8 )]
    public struct structSTISymbolControl
    {
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrAcct;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrSymbol;
            public int              lMarginPct;
            /// <summary>
            /// bSetMarginPctFlag sits at 20 or 12; the size rounds up to 24 or 16.
            /// </summary>
            public   short          bSetMarginPctFlag;
    }; // STISymbolControlStruct
	#endregion

}
