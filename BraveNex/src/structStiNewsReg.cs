/*
 * Describes a marshaled record of one BStr string and a short: 16 bytes with 8-byte pointers and 8
 * with 4-byte ones, after trailing padding.
 */
using System;
using System.Runtime.InteropServices;

namespace BraveNex
{

    #region StiNewsReg
    [Guid(   "1C4A765D-BBD6-4BDC-BD6B-A78BCFDEB9F6" )]
    [StructLayout( LayoutKind.Sequential, CharSet = CharSet.Unicode, Pack = 8 )]
    public struct structStiNewsReg
    {
        [MarshalAs( UnmanagedType.BStr )]   public  string                          bstrSymbol;
        public   short          bReg;
    };
	#endregion
}
