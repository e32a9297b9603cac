/*
 * Describes a marshaled record of BStr strings, ints, doubles and shorts, copied field by field
 * between this struct and unmanaged memory in declaration order under an 8-byte pack. It shares
 * many field names with the order-reject record but not its offsets. Its opening fields differ,
 * and nLvsQuantity, nTrailId and bstrExchOrderId2 appear only here, so offsets computed for one
 * record do not carry over to the other.
 */
using System;
using System.Runtime.InteropServices;

namespace BraveNex
{

    #region STIOrderUpdateStruct
    /// <summary>
    /// This GUID differs from those of the other records in this namespace, so COM sees this struct
    /// as its own type.
    /// </summary>
    [Guid(   "5D4A5545-619F-48AB-8E64-0CAB14A92F6F" )]
    [StructLayout( LayoutKind.Sequential, CharSet = CharSet.Unicode, Pack = 8 )]
    public struct structSTIOrderUpdate
    {
            /// <summary>
            /// nSeqNo lands at 24 with 8-byte pointers, and four padding bytes follow before
            /// bstrSide at 32; with 4-byte pointers it sits at 12 and bstrSide follows at 16.
            /// </summary>
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrAction;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrUserId;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrAccount;
            public int                nSeqNo;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrSide;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrSymbol;
            /// <summary>
            /// The three ints end at 60 in a 64-bit process and at 36 in a 32-bit one, so in both
            /// cases four padding bytes come before fLmtPrice at 64 or 40.
            /// </summary>
            public int                nQuantity;
            public int                nMinQuantity;
            public int                nLvsQuantity;
            public double             fLmtPrice;
            public double             fStpPrice;
            public int                nPriceType;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrClOrderId;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrExchClOrderId;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrExchOrderId;
            public double             fUrStpdPrice;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrTif;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrDestination;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrExecBroker;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrExecInst;
            /// <summary>
            /// Four padding bytes follow nOrderStatus on both process widths, putting fAvgExecPrice
            /// at 160 with 8-byte pointers and 104 with 4-byte ones.
            /// </summary>
            public int                nOrderStatus;
            public double             fAvgExecPrice;
            public int                nCumExecQuantity;
            /// <summary>
            /// These time fields are BStr text, so any parsing happens outside this struct.
            /// </summary>
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrOrderTime;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrUpdateTime;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrLogMessage;
            public int                nOrderRecordId;
            public int                nDbsNo;
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrInstrument;
            public int                nDisplay;
            public int                nRefreshQty;
            public double             fDiscretion;
            public double             fPegDiff;
            /// <summary>
            /// bSvrStpReleased is followed by padding up to pointer alignment before bstrBatchId:
            /// six bytes from offset 242 in a 64-bit process, two from 170 in a 32-bit one.
            /// </summary>
            public   short            bSvrStpReleased;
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
            /// <summary>
            /// nTrailId sits between two doubles, so four padding bytes always follow it; the
            /// order-reject record has no such field, and there fTilt follows fTrailInc directly.
            /// </summary>
            public int                nTrailId;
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
            /// As in the order-reject record, these four shorts fill eight bytes after an 8-aligned
            /// double, leaving nSizeLow aligned with no padding.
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
            [MarshalAs( UnmanagedType.BStr )]    public string                      bstrExchOrderId2;
            /// <summary>
            /// bstrSettleDate is the last field; a field appended after it grows the record without
            /// moving existing offsets.
            /// </summary>
            [MarshalAs( UnmanagedType.BStr )]    public string                  bstrSettleDate;
    } // STIOrderUpdateStruct

	#endregion STIOrderUpdateStruct
    
}
