' Holds one Excel RTD topic: the quote key (symbol and exchange joined by a dot), the requested
' field name and Excel's topic ID. The constructor fills objData once by calling FindData, which
' reads that field from the QuoteData kept in the shared cQuotes collection. QuoteServer builds
' these items in ConnectData and stores them by topic ID. RefreshData then sends each item's
' objData back to Excel with its topic ID. objData is a snapshot, so a changed quote reaches Excel
' only when objData is assigned again.
Imports System.Runtime.InteropServices
''' <summary>
''' The fixed GUID and ProgId give the class its COM identity, so changing them changes how COM
''' clients find it.
''' </summary>
<Guid("43FF1A6C-C5BB-466D-8701-10E569422DBB")> _
<ProgId("TaldeDex.QuoteItem")> _
Public Class QuoteItem
    ''' <summary>
    ''' ConnectData passes a key like "IBM.N" for symbol IBM on exchange N, the field name from the
    ''' cell formula, and the topic ID.
    ''' </summary>
    Sub New(ByVal strSymAndExch As String, ByVal strType As String, ByVal nTopicID As Integer)
        m_strSymAndExch = strSymAndExch
        m_strType = strType
        m_nTopicID = nTopicID
        m_objData = Me.FindData(m_strSymAndExch, strType) 'getting data based on what is returned from quote class
    End Sub
    ''' <summary>
    ''' DisconnectData uses this key to find the owning QuoteData in cQuotes. Setting it does not
    ''' recompute objData.
    ''' </summary>
    Private m_strSymAndExch As String
    Public Property strSymAndExch() As String
        Get
            Return m_strSymAndExch
        End Get
        Set(ByVal value As String)
            m_strSymAndExch = value
        End Set
    End Property
    Private m_strType As String
    Public Property strType() As String
        Get
            Return m_strType
        End Get
        Set(ByVal value As String)
            m_strType = value
        End Set
    End Property
    ''' <summary>
    ''' RefreshData puts this ID in row 0 of its array, beside objData in row 1, so Excel knows
    ''' which cell each value belongs to.
    ''' </summary>
    Private m_nTopicID As Integer
    Public Property nTopicID() As Integer
        Get
            Return m_nTopicID
        End Get
        Set(ByVal value As Integer)
            m_nTopicID = value
        End Set
    End Property
    Private m_objData As Object
    Public Property objData() As Object
        Get
            Return m_objData
        End Get
        Set(ByVal value As Object)
            m_objData = value
        End Set
    End Property
    ''' <summary>
    ''' Returns Nothing when the key is not in cQuotes or when strType matches none of the listed
    ''' names. For example, "fBidPrice" matches nothing in the first Select and returns
    ''' qData.fBidPrice from the second.
    ''' </summary>
    Function FindData(ByVal strSymAndExch As String, ByVal strType As String) As Object
        Dim objResult As Object
        Dim qData As QuoteData
        If Lookup(cQuotes, strSymAndExch, qData) Then 'Symbol and Exch to find if data/quote has been found in quotes collection
            Select Case strType
                'If found, return the respective type of data in string format
                Case "strCusip"
                    objResult = qData.strCusip
                Case "strExDivDate"
                    objResult = qData.strExDivDate
                Case "strSymbol"
                    objResult = qData.strSymbol
                Case "strUpdateTime"
                    objResult = qData.strUpdateTime
            End Select
            ' Each name appears in only one of the two Select blocks, so at most one assignment
            ' runs.
            Select Case strType
                Case "f52WeekHigh"
                    objResult = qData.f52WeekHigh
                Case "f52WeekLow"
                    objResult = qData.f52WeekLow
                Case "fAskPrice"
                    objResult = qData.fAskPrice
                Case "fBeta"
                    objResult = qData.fBeta
                Case "fBidPrice"
                    objResult = qData.fBidPrice
                Case "fClosePrice"
                    objResult = qData.fClosePrice
                Case "fDivAmt"
                    objResult = qData.fDivAmt
                Case "fEPS"
                    objResult = qData.fEPS
                Case "fHighPrice"
                    objResult = qData.fHighPrice
                Case "fLastPrice"
                    objResult = qData.fLastPrice
                Case "fOpenPrice"
                    objResult = qData.fOpenPrice
                Case "fLowPrice"
                    objResult = qData.fLowPrice
                Case "fVwap"
                    objResult = qData.fVwap
                Case "fIndicatorHigh"
                    objResult = qData.fIndicatorHigh
                Case "fIndicatorLow"
                    objResult = qData.fIndicatorLow
                Case "nAskSize"
                    objResult = qData.nAskSize
                Case "nAvgVolume"
                    objResult = qData.nAvgVolume
                Case "nBidSize"
                    objResult = qData.nBidSize
                Case "nCumVolume"
                    objResult = qData.nCumVolume
                Case "nDivFreq"
                    objResult = qData.nDivFreq
                Case "nLastSize"
                    objResult = qData.nLastSize
                Case "nSharesOutstanding"
                    objResult = qData.nSharesOutstanding
                Case "nSpCode"
                    objResult = qData.nSpCode
                Case "nMktImbalance"
                    objResult = qData.nMktImbalance
                Case "fNetChange"
                    objResult = qData.fNetChange
                Case "fPE"
                    objResult = qData.fPE
                Case "fPercentChange"
                    objResult = qData.fPercentChange
                Case "fMarketCap"
                    objResult = qData.fMarketCap
            End Select
        End If
        Return objResult
    End Function
End Class
