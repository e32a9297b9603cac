/*
 * Describes a marshaled quote record mixing BStr strings, ints, doubles and six short fields, laid
 * out in declaration order under an 8-byte pack. Strings and doubles alternate throughout, so
 * padding falls in different places in 32- and 64-bit processes. Offsets therefore have to be
 * worked out for each width separately.
 */
using System;
using System.Runtime.InteropServices;

namespace BraveNex
{

    #region STIQuoteSnapStruct
    [Guid(   "5D4A5543-619F-48AB-8E64-0CAB14A92F6F" )]
    [StructLayout( LayoutKind.Sequential, CharSet = CharSet.Unicode, Pack = 8 )]
    public struct structSTIQuoteSnap
    {
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrSymbol;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrListingExch;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrLastExch;
            /// <summary>
            /// With 8-byte pointers fLastPrice follows the three strings at 24; with 4-byte
            /// pointers the strings end at 12, so four padding bytes place it at 16.
            /// </summary>
            public double               fLastPrice;
            /// <summary>
            /// In a 64-bit process nLastSize is padded out to 8 bytes before bstrBbo (32, then 40);
            /// in a 32-bit process bstrBbo follows it directly (24, then 28).
            /// </summary>
            public int                  nLastSize;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrBbo;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrBidExch;
            public double               fBidPrice;
            public int                  nBidSize;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrAskExch;
            public double               fAskPrice;
            public int                  nAskSize;
            public double               fHighPrice;
            public double               fLowPrice;
            public double               fOpenPrice;
            public double               fClosePrice;
            public int                  nCumVolume;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrTradeCondition;
            public int                  nQuoteCondition;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrCompanyName;
            public double               f52WeekHigh;
            public double               f52WeekLow;
            public double               fEps;
            /// <summary>
            /// An int field holds at most 2,147,483,647; widening this one to long would add four
            /// bytes and shift every later offset.
            /// </summary>
            public int                  nSharesOutstanding;
            public int                  nSpCode;
            public double               fBeta;
            /// <summary>
            /// Dates and times in this record are BStr text; nothing here parses them.
            /// </summary>
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrExDivDate;
            public int                  nDivFreq;
            public double               fDivAmt;
            public int                  nAvgVolume;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrCusip;
            public double               fVwap;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrUpdateTime;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrExch;
            public int                  nSharesPerContract;
            /// <summary>
            /// The six shorts take twelve bytes right after an int, so they end on a 4-byte
            /// boundary and nPremiumMultiplier needs no padding.
            /// </summary>
            public   short              bLastPrice;
            public   short              bBidPrice;
            public   short              bAskPrice;
            public   short              bHighPrice;
            public   short              bLowPrice;
            public   short              bOpenPrice;
            public int                  nPremiumMultiplier;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrUnderlying;
            public int                  nOpenInterest;
            public double               fPremiumMultiplier;
            public int                  nAuction;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrBidBrokerCode;
            [MarshalAs( UnmanagedType.BStr )]   public string                          bstrAskBrokerCode;
            /// <summary>
            /// nShortRestriction is last; the struct size is rounded up to a multiple of 8.
            /// </summary>
            public int                  nShortRestriction;
    } // STIQuoteSnapStruct
	#endregion STIQuoteSnapStruct
    
}
