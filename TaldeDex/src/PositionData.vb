' Holds one account's position in one symbol. It is filled from a position-update structure and
' recomputed as quote prices move, and it pushes each changed field to the topics subscribed to
' it. OnPositionUpdate copies raw counts and dollars through the property setters. It then derives
' position, trade count, change, unrealized and total P&L and average price, reading bid, ask,
' last and close from the shared quote collection in RtdGlobal. Setters of published fields call
' HandleUpdate, which queues matching items in the shared topic queue under positionTopicsMutex
' and signals the position server; price setters also call the UpdateOn methods to recompute
' dependent values.
Option Strict Off
Option Explicit On

''' <summary>
''' The ProgId and Guid identify this class to COM clients, so changing either means clients
''' registered under the old values no longer reach it.
''' </summary>
<System.Runtime.InteropServices.ProgId("TaldeDex.PositionData")> _
<System.Runtime.InteropServices.Guid("FD3FA282-97E6-4122-80FB-E9A78CE5EA42")> _
Public Class PositionData
    ''' <summary>
    ''' Fields down to m_bLast are copied from each position update (close may come from the quote
    ''' instead); the quantity, position, trade and P&amp;L fields after them are derived in this
    ''' class.
    ''' </summary>
    Dim m_strAcct As String
    Dim m_strSymbol As String
    Dim m_strInstrument As String
    Dim m_fClosePrice As Double
    Dim m_fDollarsBot As Double
    Dim m_fDollarsSld As Double
    Dim m_fDollarsSldLong As Double
    Dim m_fDollarsSldShort As Double
    Dim m_fPositionCost As Double
    Dim m_fReal As Double
    Dim m_nSharesPerContract As Integer
    Dim m_nBullets As Integer
    Dim m_nConversion As Integer
    Dim m_nOpeningPosition As Integer
    Dim m_nSharesBot As Integer
    Dim m_nSharesSld As Integer
    Dim m_nSharesSldLong As Integer
    Dim m_nSharesSldShort As Integer
    Dim m_nTicketsBot As Integer
    Dim m_nTicketsSld As Integer
    Dim m_nTicketsSldLong As Integer
    Dim m_nTicketsSldShort As Integer
    Dim m_bMsgSnapShot As Boolean
    Dim m_bLast As Boolean
    Dim m_nQtyBot As Integer
    Dim m_nQtySld As Integer
    Dim m_nQtySldLong As Integer
    Dim m_nQtySldShort As Integer
    Dim m_nPos As Integer
    Dim m_nTrds As Integer
    Dim m_fUnreal As Double
    Dim m_fDollarsTotalPL As Double
    Dim m_fBidPrice As Double
    Dim m_fAskPrice As Double
    Dim m_fLastPrice As Double
    Dim m_fChange As Double
    Dim m_fPosAvgPrc As Double
    Dim m_fOPP As Double
    Dim m_fCurNetLiq As Double
    ''' <summary>
    ''' Subscriptions to this position's fields; each item carries the field name in strType, its
    ''' latest value in objData and its nTopicID, and both HandleUpdate and RefreshAllData walk it.
    ''' </summary>
    Dim m_cPositionItems As New Collection

    ''' <summary>
    ''' Assigns the backing fields directly rather than through the properties, so no HandleUpdate
    ''' or UpdateOn handler runs during construction.
    ''' </summary>
    Public Sub New()
        ' Strings start as a single space, not as empty strings.
        m_strAcct = " "
        m_strSymbol = " "
        m_strInstrument = " "
        m_fClosePrice = 0
        m_fDollarsBot = 0
        m_fDollarsSld = 0
        m_fDollarsSldLong = 0
        m_fDollarsSldShort = 0
        m_fPositionCost = 0
        m_fReal = 0
        m_fUnreal = 0
        m_fDollarsTotalPL = 0
        m_fBidPrice = 0
        m_fAskPrice = 0
        m_fLastPrice = 0
        m_fChange = 0
        m_fPosAvgPrc = 0
        m_fOPP = 0
        m_fCurNetLiq = 0
        m_nBullets = 0
        m_nConversion = 0
        m_nOpeningPosition = 0
        m_nSharesBot = 0
        m_nSharesSld = 0
        m_nSharesSldLong = 0
        m_nSharesSldShort = 0
        m_nTicketsBot = 0
        m_nTicketsSld = 0
        m_nTicketsSldLong = 0
        m_nTicketsSldShort = 0
        m_nQtyBot = 0
        m_nQtySld = 0
        m_nQtySldLong = 0
        m_nQtySldShort = 0
        m_nPos = 0
        m_nTrds = 0
        ' Starts at 1, matching the setter's rule that turns 0 into 1, so the multiplier never
        ' forces unrealized P&L to zero.
        m_nSharesPerContract = 1
        m_bMsgSnapShot = False
        m_bLast = False
    End Sub

    ''' <summary>
    ''' Every field goes through its property, so each published field notifies subscribers as it
    ''' changes, and the price setters run their UpdateOn handlers midway; the values computed
    ''' explicitly at the end are the ones that hold once all inputs are set.
    ''' </summary>
    Public Sub OnPositionUpdate(ByRef structPositionUpdate As BraveNex.structSTIPositionUpdate)
        strAcct = structPositionUpdate.bstrAcct
        ' Instrument must be set before GetClosePrice and the other quote getters, because they
        ' choose the quote key suffix from it.
        strInstrument = structPositionUpdate.bstrInstrument
        strSymbol = structPositionUpdate.bstrSym
        ' A zero close in the update is replaced by the quote's close; the setter also runs
        ' UpdateOnClosePriceChange, which at this point still sees the previous last price.
        fClosePrice = GetClosePrice(strSymbol, structPositionUpdate.fClosePrice)
        ' A zero from the update is stored as 1 by the setter.
        nSharesPerContract = structPositionUpdate.nSharesPerContract
        fDollarsBot = structPositionUpdate.fDollarsBot
        fDollarsSld = structPositionUpdate.fDollarsSld
        fDollarsSldLong = structPositionUpdate.fDollarsSldLong
        fDollarsSldShort = structPositionUpdate.fDollarsSldShort
        fPositionCost = structPositionUpdate.fPositionCost
        fReal = structPositionUpdate.fReal
        nBullets = structPositionUpdate.nBullets
        nConversion = structPositionUpdate.nConversion
        nOpeningPosition = structPositionUpdate.nOpeningPosition
        nSharesBot = structPositionUpdate.nSharesBot
        nSharesSld = structPositionUpdate.nSharesSld
        nSharesSldLong = structPositionUpdate.nSharesSldLong
        nSharesSldShort = structPositionUpdate.nSharesSldShort
        nTicketsBot = structPositionUpdate.nTicketsBot
        nTicketsSld = structPositionUpdate.nTicketsSld
        nTicketsSldLong = structPositionUpdate.nTicketsSldLong
        nTicketsSldShort = structPositionUpdate.nTicketsSldShort
        bMsgSnapShot = structPositionUpdate.bMsgSnapShot
        bLast = structPositionUpdate.bLast
        'Value for nquantitybot = nSharesBot
        'Value for nquantitysld = nSharesSld
        'Value for nquantitysldlong = nSharesSldLong
        'Value for nquantitysldshort = nSharesSldShort
        'Value for nTrds = ntickets
        nQtyBot = nSharesBot
        nQtySld = nSharesSld
        nQtySldLong = nSharesSldLong
        nQtySldShort = nSharesSldShort
        ' Example: opening position 100, 50 shares bought and 30 sold gives a position of 120.
        nPos = nSharesBot - nSharesSld + nOpeningPosition
        nTrds = nTicketsBot + nTicketsSld
        ' Close must already be set here, since each getter returns it when no quote is found.
        fBidPrice = GetBidPrice(strSymbol)
        fAskPrice = GetAskPrice(strSymbol)
        fLastPrice = GetLastPrice(strSymbol)
        ' Uses the new last and new close together, whereas the close setter above computed
        ' fChange with the old last.
        fChange = fLastPrice - fClosePrice
        fOPP = fClosePrice
        ' Instruments "O" and "X" are valued at the bid/ask midpoint, all others at last. Example:
        ' position 2, bid 1.00, ask 1.20, 100 shares per contract, cost -200 gives 2 * 1.10 * 100
        ' - 200 = 20.
        If m_strInstrument = "O" Or m_strInstrument = "X" Then
            ' Recomputed after both bid and ask are stored; when the fBidPrice setter ran,
            ' UpdateOnBidPriceChange combined the new bid with the previous ask.
            fUnreal = nPos * ((fBidPrice + fAskPrice) / 2) * nSharesPerContract + fPositionCost
        Else
            fUnreal = nPos * fLastPrice * nSharesPerContract + fPositionCost
        End If
        fDollarsTotalPL = fReal + fUnreal
        ' Guards against dividing by zero for a flat position. Example: cost -5000 with position
        ' 100 gives 50; cost 5000 with position -100 also gives 50.
        If nPos <> 0 Then
            fPosAvgPrc = fPositionCost / -nPos
        Else
            fPosAvgPrc = 0
        End If
    End Sub


    ''' <summary>
    ''' Reads the stored Me.fBidPrice, which the fBidPrice setter has already updated, rather than
    ''' the argument. Only midpoint-valued instruments depend on bid, so others leave P&amp;L
    ''' unchanged.
    ''' </summary>
    Public Sub UpdateOnBidPriceChange(ByVal fBidPrice As Double)
        'Value for fUnreal = S pos * (S Bid + S ask) / 2 * ShrsPerContract + $ Pos cost
        If m_strInstrument = "O" Or m_strInstrument = "X" Then
            fUnreal = nPos * ((Me.fBidPrice + fAskPrice) / 2) * nSharesPerContract + fPositionCost
            fDollarsTotalPL = fReal + fUnreal
        End If
    End Sub
    ''' <summary>
    ''' Same as UpdateOnBidPriceChange, reading the stored ask after the fAskPrice setter has
    ''' written it.
    ''' </summary>
    Public Sub UpdateOnAskPriceChange(ByVal fAskPrice As Double)
        'Value for fUnreal = S pos * (S Bid + S ask) / 2 * ShrsPerContract + $ Pos cost
        If m_strInstrument = "O" Or m_strInstrument = "X" Then
            fUnreal = nPos * ((fBidPrice + Me.fAskPrice) / 2) * nSharesPerContract + fPositionCost
            fDollarsTotalPL = fReal + fUnreal
        End If
    End Sub
    ''' <summary>
    ''' Last feeds unrealized P&amp;L only for instruments other than "O" and "X", but change and
    ''' total P&amp;L are refreshed for every instrument.
    ''' </summary>
    Public Sub UpdateOnLastPriceChange(ByVal fLastPrice As Double)
        'Value for fUnreal = S pos * S last * ShrsPerContract + $ Pos cost
        If m_strInstrument <> "O" And m_strInstrument <> "X" Then
            fUnreal = nPos * Me.fLastPrice * nSharesPerContract + fPositionCost
        End If
        'Value for S chg = S last - S close
        fChange = Me.fLastPrice - fClosePrice
        fDollarsTotalPL = fReal + fUnreal

    End Sub
    ''' <summary>
    ''' Only change and fOPP depend on close; unrealized P&amp;L is left as it was.
    ''' </summary>
    Public Sub UpdateOnClosePriceChange(ByVal fClosePrice As Double)
        'Value for S chg = S last - S close
        fChange = fLastPrice - Me.fClosePrice
        fOPP = Me.fClosePrice
    End Sub

    ''' <summary>
    ''' Starts from the close price, so a missing quote yields close rather than 0. Instrument "O"
    ''' looks up key symbol.O and all others symbol.*; for symbol ABC that is ABC.O or ABC.*.
    ''' </summary>
    Public Function GetBidPrice(ByVal strSymbol As String) As Double
        GetBidPrice = fClosePrice
        Dim quoteData As QuoteData
        Dim strQuoteExch = "*"
        If Me.strInstrument = "O" Then
            strQuoteExch = "O"
        End If
        If RtdGlobal.Lookup(RtdGlobal.cQuotes, strSymbol + "." + strQuoteExch, quoteData) Then
            GetBidPrice = quoteData.fBidPrice
        End If
    End Function
    ''' <summary>
    ''' Same key and close fallback as GetBidPrice, returning the quote's ask.
    ''' </summary>
    Public Function GetAskPrice(ByVal strSymbol As String) As Double
        GetAskPrice = fClosePrice
        Dim quoteData As QuoteData
        Dim strQuoteExch = "*"
        If Me.strInstrument = "O" Then
            strQuoteExch = "O"
        End If
        If RtdGlobal.Lookup(RtdGlobal.cQuotes, strSymbol + "." + strQuoteExch, quoteData) Then
            GetAskPrice = quoteData.fAskPrice
        End If
    End Function
    ''' <summary>
    ''' Falls back to close both when no quote exists and when the quote's last is zero.
    ''' </summary>
    Public Function GetLastPrice(ByVal strSymbol As String) As Double
        GetLastPrice = fClosePrice
        Dim quoteData As QuoteData
        Dim strQuoteExch = "*"
        If Me.strInstrument = "O" Then
            strQuoteExch = "O"
        End If
        If RtdGlobal.Lookup(RtdGlobal.cQuotes, strSymbol + "." + strQuoteExch, quoteData) Then
            If quoteData.fLastPrice = 0 Then
                GetLastPrice = fClosePrice
            Else
                GetLastPrice = quoteData.fLastPrice
            End If
        End If
    End Function

    ''' <summary>
    ''' The parameter shadows the fClosePrice property. A nonzero value is used as given; zero falls
    ''' back to the quote's close, which may itself be zero, and with no quote the zero is returned.
    ''' </summary>
    Public Function GetClosePrice(ByVal strSymbol As String, ByVal fClosePrice As Double) As Double
        If fClosePrice <> 0 Then
            Return fClosePrice
        Else
            Dim quoteData As QuoteData
            Dim strQuoteExch = "*"
            If Me.strInstrument = "O" Then
                strQuoteExch = "O"
            End If
            If RtdGlobal.Lookup(RtdGlobal.cQuotes, strSymbol + "." + strQuoteExch, quoteData) Then
                Return quoteData.fClosePrice
            Else
                Return fClosePrice
            End If
        End If
    End Function

    ''' <summary>
    ''' Does nothing for a field that no cell has subscribed to. Otherwise, for each topic of the
    ''' field, it stores the new value on the item, queues its topic once per topic ID, then
    ''' notifies the server.
    ''' </summary>
    Public Sub HandleUpdate(ByVal strType As String, ByRef objData As Object)
        Dim positionItem As PositionItem
        Dim existingItem As PositionItem
        For Each positionItem In cPositionItems
            ' The text compare makes matching case-insensitive, so a subscription typed NPOS
            ' matches nPos.
            If StrComp(positionItem.strType, strType, CompareMethod.Text) <> 0 Then Continue For
            positionItem.objData = objData
            ' existingItem only serves to test whether the topic is already queued, so a topic
            ' changed several times is sent once with its latest value.
            ' Holds positionTopicsMutex while the shared update queue is looked up and written; the
            ' same lock is used in RefreshAllData and RefreshData.
            RtdGlobal.positionTopicsMutex.WaitOne()
            If RtdGlobal.Lookup(RtdGlobal.cPositionTopicsForUpdate, CStr(positionItem.nTopicID), existingItem) = False Then
                RtdGlobal.cPositionTopicsForUpdate.Add(positionItem, CStr(positionItem.nTopicID))
            End If
            RtdGlobal.positionTopicsMutex.ReleaseMutex()
            ' The server is signalled for each matching item, including items whose topic was
            ' already queued.
            RtdGlobal.PositionServer.OnSTIPositionUpdate()
        Next
    End Sub

    ''' <summary>
    ''' Queues every item with its current objData whatever its field, for example so a refresh can
    ''' resend all values, and signals the server once at the end.
    ''' </summary>
    Public Sub RefreshAllData()
        For Each positionItem As PositionItem In cPositionItems
            RtdGlobal.positionTopicsMutex.WaitOne()
            ' Each item is stored under its topic ID string, the same key HandleUpdate uses, while
            ' holding the same mutex.
            RtdGlobal.SetAt(RtdGlobal.cPositionTopicsForUpdate, CStr(positionItem.nTopicID), positionItem)
            RtdGlobal.positionTopicsMutex.ReleaseMutex()
        Next
        ' Signalled once after the loop, unlike HandleUpdate, which signals once per matching
        ' item.
        RtdGlobal.PositionServer.OnSTIPositionUpdate()
    End Sub

    ''' <summary>
    ''' Published setters store the value and then call HandleUpdate with the property's own name,
    ''' which is the string subscribers' strType is matched against.
    ''' </summary>
    Property strAcct() As String
        Get
            strAcct = m_strAcct
        End Get
        Set(ByVal value As String)
            m_strAcct = value
            HandleUpdate("strAcct", m_strAcct)
        End Set
    End Property
    Property strSymbol() As String
        Get
            strSymbol = m_strSymbol
        End Get
        Set(ByVal value As String)
            m_strSymbol = value
            HandleUpdate("strSymbol", m_strSymbol)
        End Set
    End Property
    ' QtyBot
    Property nQtyBot() As Integer
        Get
            nQtyBot = m_nQtyBot
        End Get
        Set(ByVal value As Integer)
            m_nQtyBot = value
            HandleUpdate("nQtyBot", m_nQtyBot)
        End Set
    End Property

    Property nQtySld() As Integer
        Get
            nQtySld = m_nQtySld
        End Get
        Set(ByVal value As Integer)
            m_nQtySld = value
            HandleUpdate("nQtySld", m_nQtySld)
        End Set
    End Property

    ''' <summary>
    ''' Besides publishing, recomputes change and fOPP through UpdateOnClosePriceChange.
    ''' </summary>
    Property fClosePrice() As Double
        Get
            fClosePrice = m_fClosePrice
        End Get
        Set(ByVal value As Double)
            m_fClosePrice = value
            HandleUpdate("fClosePrice", m_fClosePrice)
            UpdateOnClosePriceChange(m_fClosePrice)
        End Set
    End Property

    Property nPos() As Integer
        Get
            nPos = m_nPos
        End Get
        Set(ByVal value As Integer)
            m_nPos = value
            HandleUpdate("nPos", m_nPos)
        End Set
    End Property

    Property fUnreal() As Double
        Get
            fUnreal = m_fUnreal
        End Get
        Set(ByVal value As Double)
            ' Values within 1e-6 of zero are stored as 0, so floating-point residue such as 1e-12
            ' left after a position closes is published as 0.
            If System.Math.Abs(value) < 0.000001 Then
                value = 0
            End If
            m_fUnreal = value
            HandleUpdate("fUnreal", m_fUnreal)
        End Set
    End Property

    Property fReal() As Double
        Get
            fReal = m_fReal
        End Get
        Set(ByVal value As Double)
            m_fReal = value
            HandleUpdate("fReal", m_fReal)
        End Set
    End Property

    Property nTrds() As Integer
        Get
            nTrds = m_nTrds
        End Get
        Set(ByVal value As Integer)
            m_nTrds = value
            HandleUpdate("nTrds", m_nTrds)
        End Set
    End Property

    Property fDollarsBot() As Double
        Get
            fDollarsBot = m_fDollarsBot
        End Get
        Set(ByVal value As Double)
            m_fDollarsBot = value
            HandleUpdate("fDollarsBot", m_fDollarsBot)
        End Set
    End Property

    Property fDollarsSld() As Double
        Get
            fDollarsSld = m_fDollarsSld
        End Get
        Set(ByVal value As Double)
            m_fDollarsSld = value
            HandleUpdate("fDollarsSld", m_fDollarsSld)
        End Set
    End Property

    Property fDollarsSldLong() As Double
        Get
            fDollarsSldLong = m_fDollarsSldLong
        End Get
        Set(ByVal value As Double)
            m_fDollarsSldLong = value
            HandleUpdate("fDollarsSldLong", m_fDollarsSldLong)
        End Set
    End Property

    Property fDollarsSldShort() As Double
        Get
            fDollarsSldShort = m_fDollarsSldShort
        End Get
        Set(ByVal value As Double)
            m_fDollarsSldShort = value
            HandleUpdate("fDollarsSldShort", m_fDollarsSldShort)
        End Set
    End Property

    Property nQtySldLong() As Integer
        Get
            nQtySldLong = m_nQtySldLong
        End Get
        Set(ByVal value As Integer)
            m_nQtySldLong = value
            HandleUpdate("nQtySldLong", m_nQtySldLong)
        End Set
    End Property

    Property nQtySldShort() As Integer
        Get
            nQtySldShort = m_nQtySldShort
        End Get
        Set(ByVal value As Integer)
            m_nQtySldShort = value
            HandleUpdate("nQtySldShort", m_nQtySldShort)
        End Set
    End Property

    Property fDollarsTotalPL() As Double
        Get
            fDollarsTotalPL = m_fDollarsTotalPL
        End Get
        Set(ByVal value As Double)
            ' Same near-zero clamp as fUnreal, applied to the total after real and unrealized are
            ' added.
            If System.Math.Abs(value) < 0.000001 Then
                value = 0
            End If
            m_fDollarsTotalPL = value
            HandleUpdate("fDollarsTotalPL", m_fDollarsTotalPL)
        End Set
    End Property

    Property nOpeningPosition() As Integer
        Get
            nOpeningPosition = m_nOpeningPosition
        End Get
        Set(ByVal value As Integer)
            m_nOpeningPosition = value
            HandleUpdate("nOpeningPosition", m_nOpeningPosition)
        End Set
    End Property

    Property fLastPrice() As Double
        Get
            fLastPrice = m_fLastPrice
        End Get
        Set(ByVal value As Double)
            m_fLastPrice = value
            HandleUpdate("fLastPrice", m_fLastPrice)
            ' Runs after publishing last, so subscribers get last first and then the recomputed
            ' change and P&L.
            UpdateOnLastPriceChange(m_fLastPrice)
        End Set
    End Property

    Property fChange() As Double
        Get
            fChange = m_fChange
        End Get
        Set(ByVal value As Double)
            m_fChange = value
            HandleUpdate("fChange", m_fChange)
        End Set
    End Property

    Property fPosAvgPrc() As Double
        Get
            fPosAvgPrc = m_fPosAvgPrc
        End Get
        Set(ByVal value As Double)
            ' Same near-zero clamp, so a tiny quotient from rounding is published as 0.
            If System.Math.Abs(value) < 0.000001 Then
                value = 0
            End If
            m_fPosAvgPrc = value
            HandleUpdate("fPosAvgPrc", m_fPosAvgPrc)
        End Set
    End Property

    Property fOPP() As Double
        Get
            fOPP = m_fOPP
        End Get
        Set(ByVal value As Double)
            m_fOPP = value
            HandleUpdate("fOPP", m_fOPP)
        End Set
    End Property

    Property fCurNetLiq() As Double
        Get
            fCurNetLiq = m_fCurNetLiq
        End Get
        Set(ByVal value As Double)
            m_fCurNetLiq = value
            HandleUpdate("fCurNetLiq", m_fCurNetLiq)
        End Set
    End Property

    ''' <summary>
    ''' Not published; stored only as an input to unrealized P&amp;L and average price.
    ''' </summary>
    Property fPositionCost() As Double
        Get
            fPositionCost = m_fPositionCost
        End Get
        Set(ByVal value As Double)
            m_fPositionCost = value
        End Set
    End Property

    ''' <summary>
    ''' Not published; decides midpoint versus last valuation and the quote key suffix.
    ''' </summary>
    Property strInstrument() As String
        Get
            strInstrument = m_strInstrument
        End Get
        Set(ByVal value As String)
            m_strInstrument = value
        End Set
    End Property

    Property nBullets() As Integer
        Get
            nBullets = m_nBullets
        End Get
        Set(ByVal value As Integer)
            m_nBullets = value
        End Set
    End Property

    Property nConversion() As Integer
        Get
            nConversion = m_nConversion
        End Get
        Set(ByVal value As Integer)
            m_nConversion = value
        End Set
    End Property

    Property nSharesPerContract() As Integer
        Get
            nSharesPerContract = m_nSharesPerContract
        End Get
        Set(ByVal value As Integer)
            ' Zero becomes 1 so that multiplying by it cannot zero unrealized P&L.
            If value = 0 Then
                value = 1
            End If
            m_nSharesPerContract = value
        End Set
    End Property


    ''' <summary>
    ''' Share and ticket counts from here down are stored without publishing; subscribers see them
    ''' through the quantity, position and trade fields derived from them in OnPositionUpdate.
    ''' </summary>
    Property nSharesBot() As Integer
        Get
            nSharesBot = m_nSharesBot
        End Get
        Set(ByVal value As Integer)
            m_nSharesBot = value
        End Set
    End Property

    Property nSharesSld() As Integer
        Get
            nSharesSld = m_nSharesSld
        End Get
        Set(ByVal value As Integer)
            m_nSharesSld = value
        End Set
    End Property

    Property nSharesSldLong() As Integer
        Get
            nSharesSldLong = m_nSharesSldLong
        End Get
        Set(ByVal value As Integer)
            m_nSharesSldLong = value
        End Set
    End Property

    Property nSharesSldShort() As Integer
        Get
            nSharesSldShort = m_nSharesSldShort
        End Get
        Set(ByVal value As Integer)
            m_nSharesSldShort = value
        End Set
    End Property

    Property nTicketsBot() As Integer
        Get
            nTicketsBot = m_nTicketsBot
        End Get
        Set(ByVal value As Integer)
            m_nTicketsBot = value
        End Set
    End Property

    Property nTicketsSld() As Integer
        Get
            nTicketsSld = m_nTicketsSld
        End Get
        Set(ByVal value As Integer)
            m_nTicketsSld = value
        End Set
    End Property

    Property nTicketsSldLong() As Integer
        Get
            nTicketsSldLong = m_nTicketsSldLong
        End Get
        Set(ByVal value As Integer)
            m_nTicketsSldLong = value
        End Set
    End Property

    Property nTicketsSldShort() As Integer
        Get
            nTicketsSldShort = m_nTicketsSldShort
        End Get
        Set(ByVal value As Integer)
            m_nTicketsSldShort = value
        End Set
    End Property

    ''' <summary>
    ''' Both flags are copied from each update and stored without publishing.
    ''' </summary>
    Property bMsgSnapShot() As Boolean
        Get
            bMsgSnapShot = m_bMsgSnapShot
        End Get
        Set(ByVal value As Boolean)
            m_bMsgSnapShot = value
        End Set
    End Property

    Property bLast() As Boolean
        Get
            bLast = m_bLast
        End Get
        Set(ByVal value As Boolean)
            m_bLast = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the collection changes which items HandleUpdate and RefreshAllData reach.
    ''' </summary>
    Property cPositionItems() As Collection
        Get
            cPositionItems = m_cPositionItems
        End Get
        Set(ByVal value As Collection)
            m_cPositionItems = value
        End Set
    End Property

    ''' <summary>
    ''' Bid is not published itself; its setter only recomputes unrealized and total P&amp;L for
    ''' midpoint-valued instruments.
    ''' </summary>
    Property fBidPrice() As Double
        Get
            fBidPrice = m_fBidPrice
        End Get
        Set(ByVal Value As Double)
            m_fBidPrice = Value
            UpdateOnBidPriceChange(m_fBidPrice)
        End Set
    End Property

    ''' <summary>
    ''' Ask is not published itself; like bid, it only drives the midpoint P&amp;L recomputation.
    ''' </summary>
    Property fAskPrice() As Double
        Get
            fAskPrice = m_fAskPrice
        End Get
        Set(ByVal Value As Double)
            m_fAskPrice = Value
            UpdateOnAskPriceChange(m_fAskPrice)
        End Set
    End Property
End Class
