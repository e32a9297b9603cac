using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace BraveNex
{
    /// <summary>
    /// This is a dispatch-only event interface, so the engine calls its members by DispId; the
    /// DispId values, not the order of declaration, must stay equal to those in the type library.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("52DA1024-3469-4260-9A71-E5ED514383B7")]
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _ISTIPositionEvents
    {
        /// <summary>
        /// PreserveSig keeps the raw signature without HRESULT translation; OnSTIShutdown and all
        /// of _ISTIQuoteEvents leave it off, so those members have the default signature handling.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void OnSTIPositionUpdate([In]ref structSTIPositionUpdate structPositionUpdate);

        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnSTIShutdown();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        void OnSTIPositionUpdateXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrPosition);
    }

    /// <summary>
    /// These delegates are the managed handler shapes for the events above; each one's parameters
    /// and marshalling attributes must match its interface method exactly.
    /// </summary>
    [ComVisible(false)]
    public delegate void _ISTIPositionEvents_OnSTIPositionUpdateEventHandler([In] ref structSTIPositionUpdate structPositionUpdate);

    [ComVisible(false)]
    public delegate void _ISTIPositionEvents_OnSTIPositionUpdateXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrPosition);

    /// <summary>
    /// The quote interface declares its own OnSTIShutdown with DispId 3, so a client that sinks
    /// both event interfaces gets a separate shutdown call from each.
    /// </summary>
    [ComVisible(false)]
    public delegate void _ISTIPositionEvents_OnSTIShutdownEventHandler();

    /// <summary>
    /// Here DispIds 1 to 17 are fixed by the engine; a record callback and its XML twin carry the
    /// same event, so a client usually handles only one form of each.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("7482011F-7414-460B-92A8-693F1FDB8C27")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface _ISTIQuoteEvents
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        void OnSTIQuoteUpdate([In]ref structSTIQuoteUpdate structQuoteUpdate);

        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnSTIQuoteSnap([In]ref structSTIQuoteSnap structQuoteSnap);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        void OnSTIShutdown();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        void OnSTIQuoteRqst([In]ref structSTIQuoteRqst structQuoteRqst);

        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnSTIGreeksUpdate([In]ref structSTIGreeksUpdate structGreeksUpdate);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(6)]
        void OnSTINewsUpdate([In]ref structSTINewsUpdate structNewsUpdate);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(7)]
        void OnSTIQuoteUpdateXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(8)]
        void OnSTIQuoteSnapXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(9)]
        void OnSTIQuoteRqstXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(10)]
        void OnSTIGreeksUpdateXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

        [DispId(11)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnSTINewsUpdateXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(12)]
        void OnSTIL2Update([In]ref structSTIL2Update structL2Update);

        [DispId(13)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnSTIL2UpdateXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

        /// <summary>
        /// The SafeArray holds VT_RECORD elements of structSTIL2Update, so the struct's field order
        /// and packing must match the COM record type exactly or each element is misread; the array
        /// is passed by reference and may be empty.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(14)]
        void OnSTIL2Reply([In][MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_RECORD, SafeArrayUserDefinedSubType = typeof(structSTIL2Update))] ref Array arrayL2Update);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(15)]
        void OnSTIL2ReplyXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(16)]
        void OnSTIScannerUpdate([In]ref structSTIScannerUpdate structScannerUpdate);

        [DispId(17)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnSTIScannerUpdateXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);
    }

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIGreeksUpdateEventHandler([In] ref structSTIGreeksUpdate structGreeksUpdate);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIGreeksUpdateXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

    /// <summary>
    /// The marshalling attributes repeat the SafeArray of structSTIL2Update records from
    /// OnSTIL2Reply so that both signatures stay identical.
    /// </summary>
    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIL2ReplyEventHandler([In][MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_RECORD, SafeArrayUserDefinedSubType = typeof(structSTIL2Update))] ref Array arrayL2Update);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIL2ReplyXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIL2UpdateEventHandler([In] ref structSTIL2Update structL2Update);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIL2UpdateXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTINewsUpdateEventHandler([In] ref structSTINewsUpdate structNewsUpdate);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTINewsUpdateXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIQuoteRqstEventHandler([In] ref structSTIQuoteRqst structQuoteRqst);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIQuoteRqstXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIQuoteSnapEventHandler([In] ref structSTIQuoteSnap structQuoteSnap);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIQuoteSnapXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIQuoteUpdateEventHandler([In] ref structSTIQuoteUpdate structQuoteUpdate);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIQuoteUpdateXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIScannerUpdateEventHandler([In] ref structSTIScannerUpdate structScannerUpdate);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIScannerUpdateXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIShutdownEventHandler();

    /// <summary>
    /// Sequential layout with Pack = 8 must match the COM record definition this Guid identifies;
    /// reordering, adding or removing fields, or changing a field's type, shifts every later offset
    /// and corrupts the marshalled data.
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
        /// The b...Flag fields are 16-bit shorts, not bool, so each one keeps the two-byte size of
        /// its COM counterpart; as the names suggest, each one pairs with the value field of the
        /// same name above it.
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
    /// bMsgSnapShot comes first, so it is at offset 0; the BSTR fields after it are pointers, and
    /// Pack = 8 lets the runtime insert padding before them to align them.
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

        /// <summary>
        /// nQty is followed by a double, so alignment padding may fall between them; keep the order
        /// as it is.
        /// </summary>
        public int nQty;

        public double fPrice;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrTime;

        [MarshalAs(UnmanagedType.BStr)]
        public string bstrOrigin;
    }

    /// <summary>
    /// bExtendingOnly is a 16-bit short that carries a flag; the three BSTR fields come before it.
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
    /// structSTIDrop has the same field layout as structSTILink; the two differ only in their Guid,
    /// which identifies which record type COM sees.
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
    /// Each b... field is a 16-bit short that carries a per-venue or registration flag; their order
    /// must match the COM record.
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
    /// This record is also the element type of the L2 reply SafeArray, so changing it affects both
    /// the single update and the array callbacks.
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
    /// bstrExchanges and bstrMsgTypes are strings that the engine reads; their format is fixed on
    /// the engine side.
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
    /// The largest record: every field's position is part of the binary contract, so new fields can
    /// go only where the COM definition puts them; mixed int, short, double and BSTR fields depend
    /// on Pack = 8 for their offsets.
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
        /// These shorts carry flags; they are 16-bit to match the COM record, so don't change them
        /// to bool.
        /// </summary>
        public short bPriceCheck;

        public short bPriceQtyOverride;

        public int nDisplay;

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
    /// nOrderRecordId lies between BSTR fields; the order matters for offsets just as in the other
    /// records.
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
    /// bOpenOnly is a 16-bit short flag that follows the three BSTR filter fields.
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
