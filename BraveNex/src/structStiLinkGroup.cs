/*
 * Describes a marshaled record of an int, a double and two BStr strings in declaration order.
 */
using System;
using System.Runtime.InteropServices;

namespace BraveNex
{
    #region StiLinkGroup
    [Guid(   "C09FDCE5-FEFE-4E4E-9145-C8906B8AA094" )]
    [StructLayout( LayoutKind.Sequential, CharSet = CharSet.Unicode, Pack = 8 )]
    public struct structStiLinkGroup
    {
        /// <summary>
        /// Four padding bytes follow nLinkGroup, so dPrice starts at 8 on both process widths.
        /// </summary>
        public int               nLinkGroup;
        public double            dPrice;
        [MarshalAs( UnmanagedType.BStr )]  public string bstrSym;
        [MarshalAs( UnmanagedType.BStr )]  public string bstrExch;
    } // structStiLinkGroup
	#endregion StiLinkGroup
}
