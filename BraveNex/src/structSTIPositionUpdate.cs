/*
 * Describes a marshaled record of two leading BStr strings followed mostly by int counts and
 * double amounts, laid out in declaration order under an 8-byte pack.
 */
using System;
using System.Runtime.InteropServices;

namespace BraveNex
{

    #region STIPositionUpdateStruct
    [Guid(   "5D4A5548-619F-48AB-8E64-0CAB14A92F6F" )]
    [StructLayout( LayoutKind.Sequential, CharSet = CharSet.Unicode, Pack = 8 )]
    public struct structSTIPositionUpdate
    {
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrAcct;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrSym;
            /// <summary>
            /// The two pointers and these four ints end at 32 with 8-byte pointers or at 24 with
            /// 4-byte ones, so fDollarsBot starts 8-aligned with no padding.
            /// </summary>
            public int                nSharesBot;
            public int                nSharesSld;
            public int                nTicketsBot;
            public int                nTicketsSld;
            public double             fDollarsBot;
            public double             fDollarsSld;
            public double             fReal;
            public double             fPositionCost;
            public int                nOpeningPosition;
            public int                nSharesSldLong;
            public int                nSharesSldShort;
            public int                nTicketsSldLong;
            /// <summary>
            /// nTicketsSldShort closes a run of five ints, so four padding bytes precede
            /// fDollarsSldLong on both process widths.
            /// </summary>
            public int                nTicketsSldShort;
            public double             fDollarsSldLong;
            public double             fDollarsSldShort;
            public   short            bMsgSnapShot;
            public int                nBullets;
            public int                nConversion;
            /// <summary>
            /// bLast ends two bytes short of an 8-byte boundary, so two padding bytes come before
            /// fClosePrice at 120 or 112.
            /// </summary>
            public   short            bLast;
            public double             fClosePrice;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrInstrument;
            public int                nSharesPerContract;
            public int                nPremiumMultiplier;
            public double             fBaseCurMultiplier;
            public double             fPremiumMultiplier;
    } // STIPositionUpdateStruct
	#endregion STIPositionUpdateStruct
    
}
