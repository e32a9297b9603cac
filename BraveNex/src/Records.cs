/*
 * Declares plain data records that are passed to or from COM or native code: each struct is laid
 * out in declaration order with packing capped at 8 bytes, and each string is marshaled as a BSTR.
 * Each type carries a fixed GUID, which COM type information uses to identify it. The types hold
 * no logic and declare no constructors, so default instances have null strings, which marshal as
 * null BSTRs, and zero numbers. Because the native side reads fields by offset, renaming a field
 * is harmless, but inserting, removing, reordering or retyping one changes every later offset and
 * the struct's size.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace BraveNex
{
    /// <summary>
    /// Worked layout on 64-bit: the BSTR pointer takes bytes 0–7 and lStatus takes 8–11. Bytes
    /// 12–15 are padding so the first double starts at 16. The seven doubles fill 16–71 and the
    /// eight shorts fill 72–87, for 88 bytes. On 32-bit the same fields give 80 bytes.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 8)]
    [Guid("5D4A5554-619F-48AB-8E64-0CAB14A92F6F")]
    public struct structSTIAcctUpdate
    {
        [MarshalAs(UnmanagedType.BStr)]
        public string bstrAcct;

        public int lStatus;

        public double fMaxLoss;

        public double fDayBp;

        public double fNightBp;

        public double fDayFloatBp;

        public double fNightFloatBp;

        public double fNetLiq;

        public double fMaintExcess;

        /// <summary>
        /// Eight short fields follow, the same count as the value fields above (lStatus plus seven
        /// doubles), and they are listed in the same order. Each is 2 bytes, so the block is 16
        /// bytes with no gaps.
        /// </summary>
        public short bSetStatusFlag;

        public short bSetMaxLossFlag;

        public short bSetDayBpFlag;

        public short bSetNightBpFlag;

        public short bSetDayFloatBpFlag;

        public short bSetNightFloatBpFlag;

        public short bSetNetLiqFlag;

        public short bSetMaintExcessFlag;
    }

    /// <summary>
    /// The leading short forces padding before the first pointer. On 64-bit the layout is short
    /// 0–1, pad 2–7, two BSTRs 8–23, nQty 24–27, pad 28–31, fPrice 32–39, two BSTRs 40–55, for 56
    /// bytes. On 32-bit it is 32 bytes.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 8)]
    [Guid("5D4A5549-619F-48AB-8E64-0CAB14A92F6F")]
    public struct structSTIBookUpdate
    {
        public short bMsgSnapShot;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrSymbol;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrSide;

        public int nQty;

        public double fPrice;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrTime;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrOrigin;
    }

    /// <summary>
    /// Three pointers are followed by one short, and the struct is padded at the end to pointer
    /// alignment. On 64-bit that is 24 + 2 bytes rounded up to 32.
    /// </summary>
    [Guid("5D4A5561-619F-48AB-8E64-0CAB14A92F6F")]
    [StructLayout(LayoutKind.Sequential, Pack = 8)]
    public struct structSTICancelAll
    {
        [MarshalAs(UnmanagedType.BStr)]
        public string bstrInstrument;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrSymbol;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrAccount;

        public short bExtendingOnly;
    }

    /// <summary>
    /// Same field types and order as structSTILink, but it is a separate type with its own GUID, so
    /// the two are not interchangeable without copying fields. The int is followed by 4 bytes of
    /// padding before the first pointer on 64-bit.
    /// </summary>
    [Guid("5D4A5557-619F-48AB-8E64-0CAB14A92F6F")]
    [StructLayout(LayoutKind.Sequential, Pack = 8)]
    public struct structSTIDrop
    {
        public int nGroup;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrSymbol;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrUnderlying;
    }

    /// <summary>
    /// On both 32-bit and 64-bit the doubles start at offset 8, because on 32-bit the 4-byte
    /// pointer is padded to the double's 8-byte alignment. The struct is 64 bytes on both.
    /// </summary>
    [Guid("5D4A5552-619F-48AB-8E64-0CAB14A92F6F")]
    [StructLayout(LayoutKind.Sequential, Pack = 8)]
    public struct structSTIGreeksUpdate
    {
        [MarshalAs(UnmanagedType.BStr)]
        public string bstrSymbol;

        public double fDelta;

        public double fGamma;

        public double fTheta;

        public double fVega;

        public double fRho;

        public double fTheoPrice;

        public double fImpVol;
    }

    /// <summary>
    /// One pointer plus eight 2-byte shorts gives 24 bytes on 64-bit and 20 bytes on 32-bit, with
    /// no interior padding.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 8)]
    [Guid("5D4A5562-619F-48AB-8E64-0CAB14A92F6F")]
    public struct structSTIL2Reg
    {
        [MarshalAs(UnmanagedType.BStr)]
        public string bstrSymbol;

        public short bReg;

        public short bNasdaq;

        public short bARCA;

        public short bBATS;

        public short bEDGA;

        public short bEDGX;

        public short bNyOpen;

        public short bAmexOpen;
    }

    /// <summary>
    /// On 64-bit the six BSTR pointers take bytes 0–47 and nQty takes 48–51. Four padding bytes
    /// then align fPrice to 56, for 64 bytes in total.
    /// </summary>
    [Guid("5D4A5563-619F-48AB-8E64-0CAB14A92F6F")]
    [StructLayout(LayoutKind.Sequential, Pack = 8)]
    public struct structSTIL2Update
    {
        [MarshalAs(UnmanagedType.BStr)]
        public string bstrAction;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrID;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrMaker;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrSymbol;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrSide;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrTime;

        public int nQty;

        public double fPrice;
    }

    [Guid("5D4A5550-619F-48AB-8E64-0CAB14A92F6F")]
    [StructLayout(LayoutKind.Sequential, Pack = 8)]
    public struct structSTILink
    {
        public int nGroup;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrSymbol;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrUnderlying;
    }

    /// <summary>
    /// The three leading shorts take 6 bytes, and 2 bytes of padding put the first BSTR at offset 8
    /// on 64-bit.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 8)]
    [Guid("5D4A5560-619F-48AB-8E64-0CAB14A92F6F")]
    public struct structSTIMdxRegEx
    {
        public short bReg;

        public short bAllSyms;

        public short bNewOnly;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrExchanges;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrMsgTypes;
    }

    /// <summary>
    /// The trailing short is followed by padding that rounds the size up to the pointer alignment.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 8)]
    [Guid("5D4A5553-619F-48AB-8E64-0CAB14A92F6F")]
    public struct structSTINewsUpdate
    {
        [MarshalAs(UnmanagedType.BStr)]
        public string bstrService;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrArticleDate;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrSeq;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrDisplayTime;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrKeys;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrHeadline;

        public short bHot;
    }

    /// <summary>
    /// The largest record here. Its field order is the contract with the native side, and any edit
    /// in the middle shifts every later offset. On 64-bit the first bytes are bstrSide 0–7 and
    /// nQuantity 8–11, then padding up to bstrSymbol at 16.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 8)]
    [Guid("5D4A5558-619F-48AB-8E64-0CAB14A92F6F")]
    public struct structSTIOrder
    {
        [MarshalAs(UnmanagedType.BStr)]
        public string bstrSide;

        public int nQuantity;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrSymbol;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrAccount;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrDestination;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrTif;

        public int nPriceType;

        public double fStpPrice;

        public double fLmtPrice;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrClOrderId;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrInstrument;

        /// <summary>
        /// On 64-bit, bstrInstrument ends at 88, so these two shorts take 88–91. nDisplay then fits
        /// at 92–95 with no padding.
        /// </summary>
        public short bPriceCheck;

        public short bPriceQtyOverride;

        public int nDisplay;

        /// <summary>
        /// This short sits at 96–97 on 64-bit. Six padding bytes follow so the next BSTR starts at
        /// 104; on 32-bit the gap is 2 bytes.
        /// </summary>
        public short bPossDupe;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrAccountType;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrExecInst;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrExecBroker;

        public int nMinQuantity;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrListingExchange;

        public int nRefreshQty;

        public double fDiscretion;

        public double fPegDiff;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrBatchId;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrStrategy;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrStartTime;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrEndTime;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrPairId;

        public int nDuration;

        public int nMaxPctVolume;

        public int nMinPctVolume;

        public int nExecAggression;

        public int nPingInterval;

        public int nRefreshInterval;

        public double fPctPerSlice;

        public double fPremium;

        public double fRatio;

        public double fCashComponent;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrUser;

        public int nPriceTolerance;

        public double fTrailAmt;

        public double fTrailInc;

        public int nQtyToleranceSize;

        public int nMarketStructure;

        public int nOrderCompletion;

        public int nAuction;

        public int nQtyTolerancePct;

        public int nSizeLow;

        public int nSizeMax;

        public double fTilt;

        public double fTargetPctVolume;

        public double fTargetPrice;

        public double fReactPrice;

        public double fMaxHighPctDeviation;

        public double fMaxLowPctDeviation;

        public double fExecPriceLmt;

        public double fAvgPriceLmt;

        /// <summary>
        /// These four consecutive shorts occupy exactly 8 bytes, so the BSTR after them needs no
        /// padding on either platform.
        /// </summary>
        public short bMoo;

        public short bMoc;

        public short bOpportunisticTrade;

        public short bTakeLiquidity;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrStrPriceType;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrSorPreference;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrLocateBroker;

        public int nLvsQty;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrUnderlying;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrMaturity;

        public double fStrikePrice;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrOpenClose;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrPutCall;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrCoverUncover;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrCurrency;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrSettCurrency;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrFutSettDate;

        public int nParentRecordId;

        public int nLocateQty;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrLocateTime;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrCommName;
    }

    /// <summary>
    /// nOrderRecordId lies between pointers, which leaves 4 bytes of padding after it on 64-bit.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 8)]
    [Guid("5D4A5547-619F-48AB-8E64-0CAB14A92F6F")]
    public struct structSTIOrderConfirm
    {
        [MarshalAs(UnmanagedType.BStr)]
        public string bstrAccount;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrExchClOrderId;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrExchOrderId;

        public int nOrderRecordId;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrMsgConfirm;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrClOrderId;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrInstrument;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrExchOrderId2;
    }

    /// <summary>
    /// The field types and order match structSTICancelAll: three BSTRs then a trailing short. The
    /// two share the same size and offsets, but they remain distinct types with distinct GUIDs.
    /// </summary>
    [Guid("5D4A5555-619F-48AB-8E64-0CAB14A92F6F")]
    [StructLayout(LayoutKind.Sequential, Pack = 8)]
    public struct structSTIOrderFilter
    {
        [MarshalAs(UnmanagedType.BStr)]
        public string bstrInstrument;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrSymbol;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrAccount;

        public short bOpenOnly;
    }
}
