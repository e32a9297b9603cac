/*
 * Describes a record that the .NET interop marshaler copies between this struct and unmanaged
 * memory. Each string field becomes a BSTR pointer, and int, double and short fields keep their
 * 4-, 8- and 2-byte sizes. The struct has no behavior: callers set or read its public fields, and
 * the marshaler lays them out in declaration order. It pads so each field starts at a multiple of
 * its alignment, capped at 8. A default instance has null strings and zero numbers, which marshal
 * as null BSTRs and zeros.
 */
using System;
using System.Runtime.InteropServices;

namespace BraveNex
{

    #region STIOrderRejectStruct
    /// <summary>
    /// The fixed GUID gives the struct a stable identity when it is exposed to COM; editing it
    /// makes COM treat the struct as a different type.
    /// </summary>
    [Guid(   "5D4A5546-619F-48AB-8E64-0CAB14A92F6F" )]
    [StructLayout( LayoutKind.Sequential, CharSet = CharSet.Unicode, Pack = 8 )]
    public struct structSTIOrderReject
    {
            /// <summary>
            /// Because the layout is sequential, inserting, removing or reordering any field shifts
            /// the marshaled offset of every field after it. A BStr field takes one pointer: 4
            /// bytes in a 32-bit process, 8 in a 64-bit one.
            /// </summary>
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrAccount;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrSide;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrListingExchange;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrSymbol;
            /// <summary>
            /// With 8-byte pointers the four strings above fill offsets 0 to 31, so these two ints
            /// take 32 and 36 and fLmtPrice lands on 40 with no gap; with 4-byte pointers the ints
            /// take 16 and 20 and fLmtPrice starts at 24.
            /// </summary>
            public int                nQuantity;
            public int                nMinQuantity;
            public double             fLmtPrice;
            public double             fStpPrice;
            /// <summary>
            /// nPriceType ends at offset 60 in a 64-bit process, so four padding bytes push
            /// bstrClOrderId to 64; in a 32-bit process it follows at 44 with no gap, since
            /// pointers there need only 4-byte alignment.
            /// </summary>
            public int                nPriceType;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrClOrderId;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrTif;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrDestination;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrExecBroker;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrExecInst;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrAccountType;
            /// <summary>
            /// The b-prefixed fields are short, two bytes each; a C# bool here would marshal by
            /// default as a four-byte value and move every later offset. Two padding bytes follow
            /// bPossDupe so that nDisplay starts on a 4-byte boundary.
            /// </summary>
            public   short            bPossDupe;
            public int                nDisplay;
            /// <summary>
            /// bPriceQtyOverride and bPriceCheck together fill one 4-byte slot, so nRejectReason
            /// follows them with no padding.
            /// </summary>
            public   short            bPriceQtyOverride;
            public   short            bPriceCheck;
            public int                nRejectReason;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrInstrument;
            /// <summary>
            /// Four padding bytes follow nRefreshQty in both 32- and 64-bit processes, placing
            /// fDiscretion at 96 or 144 respectively.
            /// </summary>
            public int                nRefreshQty;
            public double             fDiscretion;
            public double             fPegDiff;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrBatchId;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrStrategy;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrStartTime;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrEndTime;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrPairId;
            public int                nDuration;
            public int                nMaxPctVolume;
            public int                nMinPctVolume;
            public int                nExecAggression;
            public int                nPingInterval;
            public int                nRefreshInterval;
            public double             fPctPerSlice;
            public double             fPremium;
            public double             fRatio;
            public double             fCashComponent;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrUser;
            public int                nPriceTolerance;
            public double             fTrailAmt;
            public double             fTrailInc;
            public double             fTilt;
            public int                nQtyToleranceSize;
            public int                nMarketStructure;
            public int                nOrderCompletion;
            public int                nAuction;
            public double             fTargetPctVolume;
            public double             fTargetPrice;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrPriceType;
            public double             fReactPrice;
            public int                nQtyTolerancePct;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrSorPreference;
            public double             fMaxHighPctDeviation;
            public double             fMaxLowPctDeviation;
            public double             fExecPriceLmt;
            public double             fAvgPriceLmt;
            /// <summary>
            /// These four shorts fill exactly eight bytes after the 8-aligned fAvgPriceLmt, so
            /// nSizeLow needs no padding.
            /// </summary>
            public   short            bMoo;
            public   short            bMoc;
            public   short            bOpportunisticTrade;
            public   short            bTakeLiquidity;
            public int                nSizeLow;
            public int                nSizeMax;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrUnderlying;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrMaturity;
            public double             fStrikePrice;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrOpenClose;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrPutCall;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrCoverUncover;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrCurrency;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrSettCurrency;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrFutSettDate;
            /// <summary>
            /// The total size is rounded up to a multiple of 8, the largest field alignment, so in
            /// an array of these records every double stays aligned; a field appended after
            /// bstrSettleDate changes the size without moving any earlier field.
            /// </summary>
            [MarshalAs( UnmanagedType.BStr )]    public string                  bstrText;
            [MarshalAs( UnmanagedType.BStr )]    public string                  bstrSettleDate;
    } // STIOrderRejectStruct

	#endregion STIOrderRejectStruct
    
}
