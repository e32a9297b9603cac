/*
 * Describes a marshaled record of two BStr strings, a double, four shorts and an int in
 * declaration order.
 */
using System;
using System.Runtime.InteropServices;

namespace BraveNex
{

    #region STIScannerUpdateStruct
    [Guid(   "5D4A5564-619F-48AB-8E64-0CAB14A92F6F" )]
    [StructLayout( LayoutKind.Sequential, CharSet = CharSet.Unicode, Pack = 8 )]
    public struct structSTIScannerUpdate
    {
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrTime;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrSymbol;
            public double           fPrice;
            /// <summary>
            /// The four shorts fill eight bytes after fPrice, so nLastSize sits at 32 or 24 and the
            /// size is 40 or 32.
            /// </summary>
            public   short          bHigh;
            public   short          bLow;
            public   short          b52High;
            public   short          b52Low;
            public int              nLastSize;
    } // STIScannerUpdateStruct
	#endregion

}
