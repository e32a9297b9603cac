/*
 * Describes a marshaled quote-update record of BStr strings, ints, doubles and short fields in
 * declaration order under an 8-byte pack. It shares many field names with the snapshot record but
 * not their order, so offsets differ between the two.
 */
using System;
using System.Runtime.InteropServices;

namespace BraveNex
{

    #region STIQuoteUpdateStruct
    [Guid(   "5D4A5541-619F-48AB-8E64-0CAB14A92F6F" )]
    [StructLayout( LayoutKind.Sequential, CharSet = CharSet.Unicode, Pack = 8 )]
    public struct structSTIQuoteUpdate
    {
            [MarshalAs( UnmanagedType.BStr )]  public string                           bstrSymbol;
            [MarshalAs( UnmanagedType.BStr )]  public string                           bstrLastExch;
            public double           fLastPrice;
            public int              nLastSize;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrBbo;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrBidExch;
            public double           fBidPrice;
            public int              nBidSize;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrAskExch;
            public double           fAskPrice;
            public int              nAskSize;
            public double           fHighPrice;
            public double           fLowPrice;
            public double           fOpenPrice;
            public int              nCumVolume;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrTradeCondition;
            public int              nQuoteCondition;
            public double           fIndicatorHigh;
            public double           fIndicatorLow;
            public int              nMktImbalance;
            /// <summary>
            /// bValidMktImb sits between two ints, so two padding bytes follow it: offsets 156 and
            /// 160 with 8-byte pointers, 124 and 128 with 4-byte ones.
            /// </summary>
            public   short          bValidMktImb;
            public int              nIntradayMktImbalance;
            /// <summary>
            /// Two padding bytes after bValidIntradayMktImb bring fVwap to an 8-byte boundary, at
            /// 168 or 136.
            /// </summary>
            public   short          bValidIntradayMktImb;
            public double           fVwap;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrUpdateTime;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrExch;
            /// <summary>
            /// bValidIndicators precedes a string, so six padding bytes follow it with 8-byte
            /// pointers and two with 4-byte ones.
            /// </summary>
            public   short          bValidIndicators;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrHaltResumeStatus;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrHaltResumeReason;
            public   short          bLastPrice;
            public   short          bBidPrice;
            public   short          bAskPrice;
            public   short          bHighPrice;
            public   short          bLowPrice;
            public   short          bOpenPrice;
            public int              nMdxMsgType;
            public int              nImbalance;
            /// <summary>
            /// Two padding bytes follow bMdxSnapShot before nOpenInterest.
            /// </summary>
            public   short          bMdxSnapShot;
            public int              nOpenInterest;
            public int              nAuction;
            /// <summary>
            /// fClearingPrice starts at 248 with no gap in a 64-bit process, but in a 32-bit one
            /// four padding bytes after nAuction move it from 196 to 200.
            /// </summary>
            public double           fClearingPrice;
            public double           fReferencePrice;
            public int              nPairedQty;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrBidBrokerCode;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrAskBrokerCode;
            /// <summary>
            /// The record ends at 292 with 8-byte pointers and is padded to 296; with 4-byte
            /// pointers it ends at 232 exactly.
            /// </summary>
            public int              nShortRestriction;
    } // STIQuoteUpdateStruct
	#endregion STIQuoteUpdateStruct
    
}
