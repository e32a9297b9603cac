/*
 * Describes a marshaled trade record of BStr strings, ints, doubles and three shorts, laid out in
 * declaration order under an 8-byte pack. Its opening fields match the order-update record up to
 * nQuantity. Here only nLvsQuantity follows before a double, so offsets diverge from that point.
 */
using System;
using System.Runtime.InteropServices;

namespace BraveNex
{

    #region STITradeUpdateStruct
    [Guid(   "5D4A5544-619F-48AB-8E64-0CAB14A92F6F" )]
    [StructLayout( LayoutKind.Sequential, CharSet = CharSet.Unicode, Pack = 8 )]
    public struct structSTITradeUpdate
    {
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrAction;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrUserId;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrAccount;
            /// <summary>
            /// nSeqNo takes offset 24 with 8-byte pointers, and four padding bytes follow before
            /// bstrSide; with 4-byte pointers it takes 12 with no gap after.
            /// </summary>
            public int                nSeqNo;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrSide;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrSymbol;
            public int                nQuantity;
            public int                nLvsQuantity;
            /// <summary>
            /// Only two ints precede fExecPrice, so it lands on 56 or 32 with no padding, where the
            /// order update needs four.
            /// </summary>
            public double             fExecPrice;
            public double             fLmtPrice;
            public double             fStpPrice;
            /// <summary>
            /// With 8-byte pointers four padding bytes follow nPriceType before bstrClOrderId at
            /// 88; with 4-byte pointers bstrClOrderId follows at 60.
            /// </summary>
            public int                nPriceType;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrClOrderId;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrExchClOrderId;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrExchOrderId;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrExchExecId;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrTif;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrDestination;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrExecBroker;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrExecInst;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrOrderTime;
            /// <summary>
            /// These time fields are BStr text; nothing in this struct parses them.
            /// </summary>
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrTradeTime;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrUpdateTime;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrLogMessage;
            /// <summary>
            /// The three ints end at 196 in a 64-bit process, so four padding bytes put
            /// bstrAccountType at 200; in a 32-bit process it follows at 120.
            /// </summary>
            public int                nOrderRecordId;
            public int                nTradeRecordId;
            public int                nDbsNo;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrAccountType;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrSpecialist;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrContra;
            /// <summary>
            /// The three shorts take six bytes, and two padding bytes follow on both process
            /// widths, before bstrInstrument at 232 or 140.
            /// </summary>
            public   short            bPossDupe;
            public   short            bClearable;
            public   short            bEcnFee;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrInstrument;
            public double             fDiscretion;
            public double             fPegDiff;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrBatchId;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrUnderlying;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrMaturity;
            public double             fStrikePrice;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrOpenClose;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrPutCall;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrCoverUncover;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrCurrency;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrSettCurrency;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrFutSettDate;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrLiquidity;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrExchOrderId2;
            /// <summary>
            /// bstrLastMkt is the last field; a field appended after it moves no existing offset.
            /// </summary>
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrLastMkt;
    } // STITradeUpdateStruct

	#endregion STITradeUpdateStruct
    
}
