' Holds the latest quote for one symbol and pushes changes out to subscribed topics and to
' matching positions. OnQuoteSnap replaces every field from a full snapshot. OnQuoteUpdate merges
' only the non-empty and non-zero fields of an incremental update. Both then fill the imbalance
' and indicator values from the shared per-symbol maps and call UpdateCalcDependentMembers to
' derive change, market cap and P/E. Most property setters store the value and call HandleUpdate,
' which queues the matching QuoteItems in cQuoteTopicsForUpdate under quoteTopicsMutex and sets
' bUpdateQuotes. The last, bid, ask and close setters also copy the price onto each PositionData
' listed in cPositionMap for this symbol.
Imports System.Runtime.InteropServices

''' <summary>
''' The Guid fixes the COM class ID and the ProgId is the name COM clients use to create the object,
''' so changing either breaks clients registered against the current values.
''' </summary>
<Guid("5E2E7FCF-1E66-4C72-ABD4-BDCCD4731BEF"), ProgIdAttribute("TaldeDex.QuoteData")> _
Public Class QuoteData

	''' <summary>
	''' Maps each topic ID to its QuoteItem, which names the field, such as "fLastPrice"; a field
	''' with no item here is never queued.
	''' </summary>
	Dim m_cQuoteItems As New Collection
	''' <summary>
	''' These are backing stores only. The class's own methods assign through the properties so that
	''' each setter's normalisation and HandleUpdate run. String fields start as a single space and
	''' numeric fields at zero until the first snapshot.
	''' </summary>
	Dim m_strAskExch As String = " "
	Dim m_strBbo As String = " "
	Dim m_strBidExch As String = " "
	Dim m_strCompanyName As String = " "
	Dim m_strCusip As String = " "
	Dim m_strExDivDate As String = " "
	Dim m_strExch As String = " "
	Dim m_strLastExch As String = " "
	Dim m_strListingExch As String = " "
	Dim m_strSymbol As String = " "
	Dim m_strTradeCondition As String = " "
	Dim m_strUpdateTime As String = " "

	Dim m_f52WeekHigh As Double = 0.0
	Dim m_f52WeekLow As Double = 0.0
	Dim m_fAskPrice As Double = 0.0
	Dim m_fBeta As Double = 0.0
	Dim m_fBidPrice As Double = 0.0
	Dim m_fClosePrice As Double = 0.0
	Dim m_fDivAmt As Double = 0.0
	Dim m_fEPS As Double = 0.0
	Dim m_fHighPrice As Double = 0.0
	Dim m_fLastPrice As Double = 0.0
	Dim m_fLowPrice As Double = 0.0
	Dim m_fOpenPrice As Double = 0.0
	Dim m_fVwap As Double = 0.0
	Dim m_fNetChange As Double = 0.0
	Dim m_fPercentChange As Double = 0.0
	Dim m_fPE As Double = 0.0
	Dim m_fMarketCap As Double = 0.0
	Dim m_fIndicatorHigh As Double = 0.0
	Dim m_fIndicatorLow As Double = 0.0

	Dim m_nAskSize As Integer = 0
	Dim m_nAvgVolume As Integer = 0
	Dim m_nBidSize As Integer = 0
	Dim m_nCumVolume As Integer = 0
	Dim m_nDivFreq As Integer = 0
	Dim m_nLastSize As Integer = 0
	Dim m_nQuoteCondition As Integer = 0
	Dim m_nSharesOutstanding As Integer = 0
	Dim m_nSpCode As Integer = 0
	Dim m_nMktImbalance As Integer = 0
	Dim m_nIntradayMktImbalance As Integer = 0

	Dim m_bValidMktImb As Boolean = False
	Dim m_bValidIntradayMktImb As Boolean = False

	''' <summary>
	''' Overwrites every field with the snapshot, including empty strings and zeros, because a
	''' snapshot is complete. fNetChange, fPercentChange, fMarketCap and fPE are not taken from the
	''' struct; they are derived at the end.
	''' </summary>
	Public Sub OnQuoteSnap(ByRef structQuoteSnap As BraveNex.structSTIQuoteSnap)

		strAskExch = structQuoteSnap.bstrAskExch
		strBbo = structQuoteSnap.bstrBbo
		strBidExch = structQuoteSnap.bstrBidExch
		strCompanyName = structQuoteSnap.bstrCompanyName
		strCusip = structQuoteSnap.bstrCusip
		strExDivDate = structQuoteSnap.bstrExDivDate
		' strExch and strSymbol are assigned before any price. The bid, ask, last and close
		' setters build the position key from them, so moving the price assignments earlier would
		' update the previous symbol's positions.
		strExch = structQuoteSnap.bstrExch
		strLastExch = structQuoteSnap.bstrLastExch
		strListingExch = structQuoteSnap.bstrListingExch
		strSymbol = structQuoteSnap.bstrSymbol
		strTradeCondition = structQuoteSnap.bstrTradeCondition
		strUpdateTime = structQuoteSnap.bstrUpdateTime

		f52WeekHigh = structQuoteSnap.f52WeekHigh
		f52WeekLow = structQuoteSnap.f52WeekLow
		fAskPrice = structQuoteSnap.fAskPrice
		fBeta = structQuoteSnap.fBeta
		fBidPrice = structQuoteSnap.fBidPrice
		fClosePrice = structQuoteSnap.fClosePrice
		fDivAmt = structQuoteSnap.fDivAmt
		fEPS = structQuoteSnap.fEps
		fHighPrice = structQuoteSnap.fHighPrice
		fLastPrice = structQuoteSnap.fLastPrice
		fLowPrice = structQuoteSnap.fLowPrice
		fOpenPrice = structQuoteSnap.fOpenPrice
		fVwap = structQuoteSnap.fVwap

		nAskSize = structQuoteSnap.nAskSize
		nAvgVolume = structQuoteSnap.nAvgVolume
		nBidSize = structQuoteSnap.nBidSize
		nCumVolume = structQuoteSnap.nCumVolume
		nDivFreq = structQuoteSnap.nDivFreq
		nLastSize = structQuoteSnap.nLastSize
		nQuoteCondition = structQuoteSnap.nQuoteCondition
		nSharesOutstanding = structQuoteSnap.nSharesOutstanding
		nSpCode = structQuoteSnap.nSpCode

		' If a map has no entry for this symbol, the value is set to 0 so a stale figure is not
		' published. Each assignment goes through the setter and queues the field.
		If Not Lookup(cImbalanceMap, structQuoteSnap.bstrSymbol, nMktImbalance) Then
			nMktImbalance = 0
		End If
		If Not Lookup(cIndHighMap, structQuoteSnap.bstrSymbol, fIndicatorHigh) Then
			fIndicatorHigh = 0
		End If
		If Not Lookup(cIndLowMap, structQuoteSnap.bstrSymbol, fIndicatorLow) Then
			fIndicatorLow = 0
		End If

		' This runs last because it reads fClosePrice, fLastPrice, nSharesOutstanding and fEPS,
		' which must all hold the new values first.
		UpdateCalcDependentMembers()

	End Sub

	''' <summary>
	''' Merges an incremental update. An empty string or a zero number means "unchanged", so an
	''' update can never set one of these fields to empty or to 0. Fields the update struct does not
	''' carry, such as strExch, fClosePrice, fEPS and nSharesOutstanding, keep their snapshot
	''' values.
	''' </summary>
	Public Sub OnQuoteUpdate(ByRef structQuoteUpdate As BraveNex.structSTIQuoteUpdate)

		If structQuoteUpdate.bstrAskExch <> "" Then strAskExch = structQuoteUpdate.bstrAskExch
		If structQuoteUpdate.bstrBbo <> "" Then strBbo = structQuoteUpdate.bstrBbo
		If structQuoteUpdate.bstrBidExch <> "" Then strBidExch = structQuoteUpdate.bstrBidExch
		If structQuoteUpdate.bstrLastExch <> "" Then strLastExch = structQuoteUpdate.bstrLastExch
		If structQuoteUpdate.bstrSymbol <> "" Then strSymbol = structQuoteUpdate.bstrSymbol
		If structQuoteUpdate.bstrTradeCondition <> "" Then strTradeCondition = structQuoteUpdate.bstrTradeCondition
		If structQuoteUpdate.bstrUpdateTime <> "" Then strUpdateTime = structQuoteUpdate.bstrUpdateTime

		' The following Quote fields come from the Board Managers and get updated only if they're not zero
		If structQuoteUpdate.fAskPrice <> 0.0 Then fAskPrice = structQuoteUpdate.fAskPrice
		If structQuoteUpdate.fBidPrice <> 0.0 Then fBidPrice = structQuoteUpdate.fBidPrice
		If structQuoteUpdate.fHighPrice <> 0.0 Then fHighPrice = structQuoteUpdate.fHighPrice
		If structQuoteUpdate.fLastPrice <> 0.0 Then fLastPrice = structQuoteUpdate.fLastPrice
		If structQuoteUpdate.fLowPrice <> 0.0 Then fLowPrice = structQuoteUpdate.fLowPrice
		If structQuoteUpdate.fOpenPrice <> 0.0 Then fOpenPrice = structQuoteUpdate.fOpenPrice
		If structQuoteUpdate.fVwap <> 0.0 Then fVwap = structQuoteUpdate.fVwap

		' Sizes and cumulative volume follow the same rule as the prices above: a 0 in the update
		' leaves the stored value alone.
		If structQuoteUpdate.nAskSize <> 0 Then nAskSize = structQuoteUpdate.nAskSize
		If structQuoteUpdate.nBidSize <> 0 Then nBidSize = structQuoteUpdate.nBidSize
		If structQuoteUpdate.nCumVolume <> 0 Then nCumVolume = structQuoteUpdate.nCumVolume
		If structQuoteUpdate.nLastSize <> 0 Then nLastSize = structQuoteUpdate.nLastSize

		' Unlike the fields above, the quote condition is always overwritten, including with 0.
		' Its setter does not call HandleUpdate, so no topic is queued for it.
		nQuoteCondition = structQuoteUpdate.nQuoteCondition

		' strSymbol, merged above, still holds the symbol when the update leaves it empty.
		If Not Lookup(cImbalanceMap, strSymbol, nMktImbalance) Then
			nMktImbalance = 0
		End If
		If Not Lookup(cIndHighMap, strSymbol, fIndicatorHigh) Then
			fIndicatorHigh = 0
		End If
		If Not Lookup(cIndLowMap, strSymbol, fIndicatorLow) Then
			fIndicatorLow = 0
		End If

		UpdateCalcDependentMembers()

	End Sub

	''' <summary>
	''' Derives the change, market cap and P/E fields from the stored prices. Each result is
	''' assigned through its setter, so it is normalised and queued like any other field.
	''' </summary>
	Sub UpdateCalcDependentMembers()

		' The user may not always subscribe to the client increments and in those cases we try to fill in some relevant ones
		If fLastPrice = 0.0 Then fLastPrice = fClosePrice
		' When there is no close price the percent change is forced to 0, which also avoids
		' dividing by zero. Example: last 105 and close 100 give (105 - 100) / 100 * 100 = 5.0
		' percent.
		If fClosePrice = 0.0 Then
			fPercentChange = 0.0
		Else
			fPercentChange = (fLastPrice - fClosePrice) / fClosePrice * 100.0
		End If
		' Example: last 105 and close 100 give a net change of 5. When last was 0 it was first
		' replaced by close, so both changes come out as 0.
		fNetChange = fLastPrice - fClosePrice
		' The Integer share count is widened to Double before multiplying. Example: 1,000,000
		' shares at 105 gives 105,000,000.
		fMarketCap = nSharesOutstanding * fLastPrice
		' With an EPS of 0, fPE keeps its previous value rather than being recomputed or cleared.
		' Example: last 105 and EPS 5 give a P/E of 21.
		If fEPS <> 0.0 Then fPE = fLastPrice / fEPS

	End Sub

	''' <summary>
	''' Copies a new bid price onto every position held for this symbol. The parameter shadows the
	''' fBidPrice property, so the bare name inside refers to the argument.
	''' </summary>
	Sub UpdateOnBidPriceChange(ByVal fBidPrice As Double)

		' Check the corresponding position
		Dim cPositions As Collection
		Dim oPosition As PositionData
		' The position key is the symbol, an underscore and an exchange code. The code is "E" by
		' default and "O" when strExch is "O". It becomes "X" for a seven-character symbol with
		' "/" at index 3, so "ABC/DEF" gives "ABC/DEF_X" whatever strExch holds.
		Dim sPrmExchange As String = "E"
		If strExch = "O" Then sPrmExchange = "O"
		If strSymbol.Length = 7 And strSymbol.IndexOf("/") = 3 Then
			sPrmExchange = "X"
		End If
		If Lookup(cPositionMap, strSymbol + "_" + sPrmExchange, cPositions) Then
			' A VB Collection is indexed from 1, and the loop sets the price on every PositionData
			' stored under the key.
			For i = 1 To cPositions.Count
				oPosition = cPositions.Item(i)
				oPosition.fBidPrice = fBidPrice
			Next i
		End If

	End Sub

	''' <summary>
	''' Same key rule and loop as UpdateOnBidPriceChange, but it sets the ask price on each matching
	''' position.
	''' </summary>
	Sub UpdateOnAskPriceChange(ByVal fAskPrice As Double)

		' Check the corresponding position
		Dim cPositions As Collection
		Dim oPosition As PositionData
		Dim sPrmExchange As String = "E"
		If strExch = "O" Then sPrmExchange = "O"
		If strSymbol.Length = 7 And strSymbol.IndexOf("/") = 3 Then
			sPrmExchange = "X"
		End If
		If Lookup(cPositionMap, strSymbol + "_" + sPrmExchange, cPositions) Then
			For i = 1 To cPositions.Count
				oPosition = cPositions.Item(i)
				oPosition.fAskPrice = fAskPrice
			Next i
		End If

	End Sub

	''' <summary>
	''' Same key rule and loop as UpdateOnBidPriceChange, but it sets the last price on each
	''' matching position.
	''' </summary>
	Sub UpdateOnLastPriceChange(ByVal fLastPrice As Double)

		Dim cPositions As Collection
		Dim oPosition As PositionData
		Dim sPrmExchange As String = "E"
		If strExch = "O" Then sPrmExchange = "O"
		If strSymbol.Length = 7 And strSymbol.IndexOf("/") = 3 Then
			sPrmExchange = "X"
		End If
		If Lookup(cPositionMap, strSymbol + "_" + sPrmExchange, cPositions) Then
			For i = 1 To cPositions.Count
				oPosition = cPositions.Item(i)
				oPosition.fLastPrice = fLastPrice
			Next i
		End If

	End Sub

	''' <summary>
	''' Same key rule and loop as UpdateOnBidPriceChange, but it sets the close price on each
	''' matching position.
	''' </summary>
	Sub UpdateOnClosePriceChange(ByVal fClosePrice As Double)

		Dim cPositions As Collection
		Dim oPosition As PositionData
		Dim sPrmExchange As String = "E"
		If strExch = "O" Then sPrmExchange = "O"
		If strSymbol.Length = 7 And strSymbol.IndexOf("/") = 3 Then
			sPrmExchange = "X"
		End If
		If Lookup(cPositionMap, strSymbol + "_" + sPrmExchange, cPositions) Then
			For i = 1 To cPositions.Count
				oPosition = cPositions.Item(i)
				oPosition.fClosePrice = fClosePrice
			Next i
		End If

	End Sub

	''' <summary>
	''' Publishes one field change. strType is the field name passed by the setter, and objData is
	''' its new value, boxed.
	''' </summary>
	Public Sub HandleUpdate(ByVal strType As String, ByVal objData As Object)

		Dim oQuoteItem As QuoteItem
		Dim quoteItemForUpdateList As QuoteItem

		' Only fields with a registered QuoteItem are queued; changes to other fields are stored
		' but not sent. Every topic that asks for the field has its own item.
		For Each oQuoteItem In cQuoteItems
			' StrComp with CompareMethod.Text is case-insensitive, so an item whose strType is
			' "FLASTPRICE" still matches "fLastPrice".
			If StrComp(oQuoteItem.strType, strType, CompareMethod.Text) <> 0 Then Continue For
			oQuoteItem.objData = objData
			' Add this quote update to the list of quotes to be updated on the TWS if it is not already there
			' The lookup and the Add are made while holding quoteTopicsMutex, so RefreshData cannot
			' replace or read the list between them.
			quoteTopicsMutex.WaitOne()
			' Collection.Add throws when the key already exists, so the lookup keeps each topic ID
			' queued at most once. The topic ID is converted to a string because Collection keys
			' are strings.
			If Not Lookup(cQuoteTopicsForUpdate, CStr(oQuoteItem.nTopicID), quoteItemForUpdateList) Then
				cQuoteTopicsForUpdate.Add(oQuoteItem, oQuoteItem.nTopicID)
			End If
			quoteTopicsMutex.ReleaseMutex()
			' The flag is raised only when at least one item matched. A field with no matching
			' item changes nothing outside this object.
			bUpdateQuotes = True
			If bThrottleOnIdle Then
				' When bThrottleOnIdle is set, the server is notified once per matching item, not
				' once per call.
				RtdGlobal.QuoteServer.QuoteUpdateNotify()
			End If
		Next

	End Sub

	''' <summary>
	''' Changing the symbol also changes the position key that later bid, ask, last and close
	''' changes use. Positions already updated under the old key are not touched.
	''' </summary>
	Public Property strSymbol() As String
		Get
			Return m_strSymbol
		End Get
		Set(ByVal strValue As String)
			m_strSymbol = strValue
			HandleUpdate("strSymbol", strSymbol)
		End Set
	End Property

	Public Property strExch() As String
		Get
			Return m_strExch
		End Get
		Set(ByVal strValue As String)
			m_strExch = strValue
			HandleUpdate("strExch", m_strExch)
		End Set
	End Property

	''' <summary>
	''' The value is queued for topics first and then copied to the positions.
	''' UpdateCalcDependentMembers may also land here when it replaces a zero last price with the
	''' close price.
	''' </summary>
	Public Property fLastPrice() As Double
		Get
			Return m_fLastPrice
		End Get
		Set(ByVal fValue As Double)
			m_fLastPrice = fValue
			HandleUpdate("fLastPrice", m_fLastPrice)
			UpdateOnLastPriceChange(m_fLastPrice)
		End Set
	End Property

	Public Property fBidPrice() As Double
		Get
			Return m_fBidPrice
		End Get
		Set(ByVal fValue As Double)
			m_fBidPrice = fValue
			HandleUpdate("fBidPrice", m_fBidPrice)
			UpdateOnBidPriceChange(m_fBidPrice)
		End Set
	End Property

	Public Property fAskPrice() As Double
		Get
			Return m_fAskPrice
		End Get
		Set(ByVal fValue As Double)
			m_fAskPrice = fValue
			HandleUpdate("fAskPrice", m_fAskPrice)
			UpdateOnAskPriceChange(m_fAskPrice)
		End Set
	End Property

	Public Property fNetChange() As Double
		Get
			Return m_fNetChange
		End Get
		Set(ByVal fValue As Double)
			' Values smaller than 1E-06 in magnitude, such as floating-point residue from the
			' subtraction, are stored and published as exactly 0.
			If Math.Abs(fValue) < 1E-06 Then fValue = 0.0
			m_fNetChange = fValue
			HandleUpdate("fNetChange", m_fNetChange)
		End Set
	End Property

	Public Property fPercentChange() As Double
		Get
			Return m_fPercentChange
		End Get
		Set(ByVal fValue As Double)
			If Math.Abs(fValue) < 1E-06 Then fValue = 0.0
			m_fPercentChange = fValue
			HandleUpdate("fPercentChange", m_fPercentChange)
		End Set
	End Property

	Public Property nLastSize() As Integer
		Get
			Return m_nLastSize
		End Get
		Set(ByVal nValue As Integer)
			' A size of exactly -1 is stored as 0. Any other negative value passes through
			' unchanged.
			If nValue = -1 Then nValue = 0
			m_nLastSize = nValue
			HandleUpdate("nLastSize", m_nLastSize)
		End Set
	End Property

	Public Property nBidSize() As Integer
		Get
			Return m_nBidSize
		End Get
		Set(ByVal nValue As Integer)
			If nValue = -1 Then nValue = 0
			m_nBidSize = nValue
			HandleUpdate("nBidSize", m_nBidSize)
		End Set
	End Property

	Public Property nAskSize() As Integer
		Get
			Return m_nAskSize
		End Get
		Set(ByVal nValue As Integer)
			If nValue = -1 Then nValue = 0
			m_nAskSize = nValue
			HandleUpdate("nAskSize", m_nAskSize)
		End Set
	End Property

	Public Property fHighPrice() As Double
		Get
			Return m_fHighPrice
		End Get
		Set(ByVal fValue As Double)
			' Only an exact -1.0 is mapped to 0.0. Other values, including other negatives, are
			' stored as given.
			If fValue = -1.0 Then fValue = 0.0
			m_fHighPrice = fValue
			HandleUpdate("fHighPrice", m_fHighPrice)
		End Set
	End Property

	Public Property fLowPrice() As Double
		Get
			Return m_fLowPrice
		End Get
		Set(ByVal fValue As Double)
			If fValue = -1.0 Then fValue = 0.0
			m_fLowPrice = fValue
			HandleUpdate("fLowPrice", m_fLowPrice)
		End Set
	End Property

	Public Property fOpenPrice() As Double
		Get
			Return m_fOpenPrice
		End Get
		Set(ByVal fValue As Double)
			If fValue = -1.0 Then fValue = 0.0
			m_fOpenPrice = fValue
			HandleUpdate("fOpenPrice", m_fOpenPrice)
		End Set
	End Property

	''' <summary>
	''' Setting the close price does not recompute the derived fields by itself. Only OnQuoteSnap
	''' and OnQuoteUpdate call UpdateCalcDependentMembers.
	''' </summary>
	Public Property fClosePrice() As Double
		Get
			Return m_fClosePrice
		End Get
		Set(ByVal fValue As Double)
			m_fClosePrice = fValue
			HandleUpdate("fClosePrice", m_fClosePrice)
			UpdateOnClosePriceChange(m_fClosePrice)
		End Set
	End Property

	Public Property nCumVolume() As Integer
		Get
			Return m_nCumVolume
		End Get
		Set(ByVal nValue As Integer)
			If nValue = -1 Then nValue = 0
			m_nCumVolume = nValue
			HandleUpdate("nCumVolume", m_nCumVolume)
		End Set
	End Property

	Public Property strUpdateTime() As String
		Get
			Return m_strUpdateTime
		End Get
		Set(ByVal strValue As String)
			m_strUpdateTime = strValue
			HandleUpdate("strUpdateTime", m_strUpdateTime)
		End Set
	End Property

	Public Property nAvgVolume() As Integer
		Get
			Return m_nAvgVolume
		End Get
		Set(ByVal nValue As Integer)
			m_nAvgVolume = nValue
			HandleUpdate("nAvgVolume", m_nAvgVolume)
		End Set
	End Property

	Public Property fIndicatorHigh() As Double
		Get
			Return m_fIndicatorHigh
		End Get
		Set(ByVal fValue As Double)
			m_fIndicatorHigh = fValue
			HandleUpdate("fIndicatorHigh", m_fIndicatorHigh)
		End Set
	End Property

	Public Property fIndicatorLow() As Double
		Get
			Return m_fIndicatorLow
		End Get
		Set(ByVal fValue As Double)
			m_fIndicatorLow = fValue
			HandleUpdate("fIndicatorLow", m_fIndicatorLow)
		End Set
	End Property

	Public Property nMktImbalance() As Integer
		Get
			Return m_nMktImbalance
		End Get
		Set(ByVal nValue As Integer)
			m_nMktImbalance = nValue
			HandleUpdate("nMktImbalance", m_nMktImbalance)
		End Set
	End Property

	Public Property f52WeekHigh() As Double
		Get
			Return m_f52WeekHigh
		End Get
		Set(ByVal fValue As Double)
			m_f52WeekHigh = fValue
			HandleUpdate("f52WeekHigh", m_f52WeekHigh)
		End Set
	End Property

	Public Property f52WeekLow() As Double
		Get
			Return m_f52WeekLow
		End Get
		Set(ByVal fValue As Double)
			m_f52WeekLow = fValue
			HandleUpdate("f52WeekLow", m_f52WeekLow)
		End Set
	End Property

	Public Property fEPS() As Double
		Get
			Return m_fEPS
		End Get
		Set(ByVal fValue As Double)
			' EPS is normalised the same way, and the normalised value matters downstream: an EPS
			' below 1E-06 becomes 0, which makes UpdateCalcDependentMembers skip the P/E
			' calculation.
			If Math.Abs(fValue) < 1E-06 Then fValue = 0.0
			m_fEPS = fValue
			HandleUpdate("fEPS", m_fEPS)
		End Set
	End Property

	Public Property fPE() As Double
		Get
			Return m_fPE
		End Get
		Set(ByVal fValue As Double)
			If Math.Abs(fValue) < 1E-06 Then fValue = 0.0
			m_fPE = fValue
			HandleUpdate("fPE", m_fPE)
		End Set
	End Property

	Public Property nSharesOutstanding() As Integer
		Get
			Return m_nSharesOutstanding
		End Get
		Set(ByVal nValue As Integer)
			m_nSharesOutstanding = nValue
			HandleUpdate("nSharesOutstanding", m_nSharesOutstanding)
		End Set
	End Property

	Public Property fMarketCap() As Double
		Get
			Return m_fMarketCap
		End Get
		Set(ByVal fValue As Double)
			m_fMarketCap = fValue
			HandleUpdate("fMarketCap", m_fMarketCap)
		End Set
	End Property

	Public Property fBeta() As Double
		Get
			Return m_fBeta
		End Get
		Set(ByVal fValue As Double)
			m_fBeta = fValue
			HandleUpdate("fBeta", m_fBeta)
		End Set
	End Property

	Public Property strExDivDate() As String
		Get
			Return m_strExDivDate
		End Get
		Set(ByVal strValue As String)
			m_strExDivDate = strValue
			HandleUpdate("strExDivDate", m_strExDivDate)
		End Set
	End Property

	Public Property nDivFreq() As Integer
		Get
			Return m_nDivFreq
		End Get
		Set(ByVal nValue As Integer)
			m_nDivFreq = nValue
			HandleUpdate("nDivFreq", m_nDivFreq)
		End Set
	End Property

	Public Property nSpCode() As Integer
		Get
			Return m_nSpCode
		End Get
		Set(ByVal nValue As Integer)
			m_nSpCode = nValue
			HandleUpdate("nSpCode", m_nSpCode)
		End Set
	End Property

	Public Property strCusip() As String
		Get
			Return m_strCusip
		End Get
		Set(ByVal strValue As String)
			m_strCusip = strValue
			HandleUpdate("strCusip", m_strCusip)
		End Set
	End Property

	Public Property fDivAmt() As Double
		Get
			Return m_fDivAmt
		End Get
		Set(ByVal fValue As Double)
			m_fDivAmt = fValue
			HandleUpdate("fDivAmt", m_fDivAmt)
		End Set
	End Property

	Public Property fVwap() As Double
		Get
			Return m_fVwap
		End Get
		Set(ByVal fValue As Double)
			m_fVwap = fValue
			HandleUpdate("fVwap", m_fVwap)
		End Set
	End Property

	''' <summary>
	''' This setter and the ones after it only store the value and never call HandleUpdate. A
	''' QuoteItem registered for one of these fields is never queued by a change here.
	''' </summary>
	Public Property strAskExch() As String
		Get
			Return m_strAskExch
		End Get
		Set(ByVal strValue As String)
			m_strAskExch = strValue
		End Set
	End Property

	Public Property strBbo() As String
		Get
			Return m_strBbo
		End Get
		Set(ByVal strValue As String)
			m_strBbo = strValue
		End Set
	End Property

	Public Property strBidExch() As String
		Get
			Return m_strBidExch
		End Get
		Set(ByVal strValue As String)
			m_strBidExch = strValue
		End Set
	End Property

	Public Property strCompanyName() As String
		Get
			Return m_strCompanyName
		End Get
		Set(ByVal strValue As String)
			m_strCompanyName = strValue
		End Set
	End Property

	Public Property strLastExch() As String
		Get
			Return m_strLastExch
		End Get
		Set(ByVal strValue As String)
			m_strLastExch = strValue
		End Set
	End Property

	Public Property strListingExch() As String
		Get
			Return m_strListingExch
		End Get
		Set(ByVal strValue As String)
			m_strListingExch = strValue
		End Set
	End Property

	''' <summary>
	''' Stores the value only, so an update that always overwrites this field still queues no topic
	''' for it.
	''' </summary>
	Public Property nQuoteCondition() As Integer
		Get
			Return m_nQuoteCondition
		End Get
		Set(ByVal nValue As Integer)
			m_nQuoteCondition = nValue
		End Set
	End Property

	Public Property strTradeCondition() As String
		Get
			Return m_strTradeCondition
		End Get
		Set(ByVal strValue As String)
			m_strTradeCondition = strValue
		End Set
	End Property

	''' <summary>
	''' Stored only, with no queuing. Nothing in this class sets it; only nMktImbalance is filled
	''' from cImbalanceMap.
	''' </summary>
	Public Property nIntradayMktImbalance() As Integer
		Get
			Return m_nIntradayMktImbalance
		End Get
		Set(ByVal nValue As Integer)
			m_nIntradayMktImbalance = nValue
		End Set
	End Property

	Public Property bValidMktImb() As Boolean
		Get
			Return m_bValidMktImb
		End Get
		Set(ByVal bValue As Boolean)
			m_bValidMktImb = bValue
		End Set
	End Property

	Public Property bValidIntradayMktImb() As Boolean
		Get
			Return m_bValidIntradayMktImb
		End Get
		Set(ByVal bValue As Boolean)
			m_bValidIntradayMktImb = bValue
		End Set
	End Property

	''' <summary>
	''' Replacing the collection changes which QuoteItems HandleUpdate scans from the next field
	''' change onwards. Entries already queued in cQuoteTopicsForUpdate stay there.
	''' </summary>
	Public Property cQuoteItems() As Collection
		Get
			Return m_cQuoteItems
		End Get
		Set(ByVal cQuoteItemsValue As Collection)
			m_cQuoteItems = cQuoteItemsValue
		End Set
	End Property

End Class
