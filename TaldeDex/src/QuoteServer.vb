Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports BraveNex
<ComVisible(True)> _
<Guid("29EF663A-2B64-4719-99DC-49ED94BF2FD6")> _
<ProgId("Quote.Server")> _
Public Class QuoteServer
    Implements Excel.IRtdServer
    Sub New()
        RtdGlobal.QuoteServer = Me 'creating new QuoteServer in RtdGlobal module
        ' The timer period follows Excel's throttle interval. A value of 0 switches to
        ' throttle-on-idle with no timer.
        SetTimer(RtdGlobal.ExcelHandle.ExcelApp.RTD.ThrottleInterval) 'Setting the timer
    End Sub
    Private m_ExcelRTDUpdate As Excel.IRTDUpdateEvent 'Create a new IRTD Update Event object variable
    ''' <summary>
    ''' Because the field is WithEvents, assigning a new Timer hooks m_Timer_Elapsed to it, and
    ''' assigning Nothing unhooks it.
    ''' </summary>
    Private WithEvents m_Timer As Timers.Timer
    Function ConnectData(ByVal TopicID As Integer, ByRef Strings As System.Array, ByRef GetNewValues As Boolean) As Object Implements Excel.IRtdServer.ConnectData
        'Main RTD Event, Setting the cell
        GetNewValues = True
        Dim strSymbol As String
        ' Strings must hold at least three entries: symbol, exchange and field name.
        strSymbol = CStr(Strings(0))
        Dim strExchange As String
        strExchange = CStr(Strings(1))
        Dim strDataType As String
        strDataType = CStr(Strings(2))
        Dim strSymAndExch As String
        'Creating a key from the symbol and exchange
        strSymAndExch = Strings(0) & "." & Strings(1)
        Dim rtdNewItem As QuoteItem
        ' The platform objects are created on the first topic that arrives, not in ServerStart.
        If IsNothing(STIPosition) Or IsNothing(STIQuote) Then 'Check to see if either STIQuote or STIPosition is NULL
            STIApp = New STIAppClass
            STIPosition = New STIPositionClass 'sets STIPosition
            STIQuote = New STIQuoteClass 'sets STIQuote
            bRTDEnabled = True
            STIApp.SetModeXML(True)
            RtdGlobal.ExcelHandle.OnAutoEnable() 'Load,Unload,otherwise
        End If
        Dim rtdquote As QuoteData
        'Check to see if quote has been received for symbols
        If Not Lookup(cQuotes, strSymAndExch, rtdquote) Then
            'If it's not in the quotes collection, add to quotes collection 
            'and register the quote for to the cell
            rtdquote = New QuoteData()
            ' The first topic for a key creates its QuoteData, marks the snapshot as requested and
            ' registers the symbol. The cell shows "Waiting..." until a refresh delivers a value.
            cQuotes.Add(rtdquote, strSymAndExch)
            rtdNewItem = New QuoteItem(strSymAndExch, strDataType, TopicID)
            rtdquote.cQuoteItems.Add(rtdNewItem, CStr(TopicID))
            cQuoteItems.Add(rtdNewItem, CStr(TopicID))
            SetAt(cRequestedSnap, strSymAndExch, True)
            STIQuote.RegisterQuote(strSymbol, strExchange)
            Return "Waiting..."
        Else
            Dim strSymbolandExchange As String
            Dim bTest As Boolean
            ' A symbol listed in cMDXSymbols whose key has no snapshot request yet is registered
            ' again and answered with "Waiting...".
            If Lookup(cMDXSymbols, strSymbol, strSymbolandExchange) And Not Lookup(cRequestedSnap, strSymAndExch, bTest) Then
                rtdNewItem = New QuoteItem(strSymAndExch, strDataType, TopicID)
                rtdquote.cQuoteItems.Add(rtdNewItem, CStr(TopicID))
                cQuoteItems.Add(rtdNewItem, CStr(TopicID))
                SetAt(cRequestedSnap, strSymAndExch, True)
                STIQuote.RegisterQuote(strSymbol, strExchange)
                Return "Waiting..."
            End If
            Dim rtdItem As QuoteItem
            ' Items are kept per topic, so two topics for the same field of a quote (the symbol
            ' written in another case, say) each get their own item and are both refreshed.
            If Not Lookup(rtdquote.cQuoteItems, CStr(TopicID), rtdItem) Then
                'If the item isn't in our collection then add it
                rtdItem = New QuoteItem(strSymAndExch, strDataType, TopicID)
                rtdquote.cQuoteItems.Add(rtdItem, CStr(TopicID))
                cQuoteItems.Add(rtdItem, CStr(TopicID))
            End If
            'Tell them the data element they asked for
            Return rtdItem.objData
        End If
    End Function
    ''' <summary>
    ''' Removes the topic's item from its quote and from the topic index. The QuoteData itself stays
    ''' in cQuotes.
    ''' </summary>
    Sub DisconnectData(ByVal TopicID As Integer) Implements Excel.IRtdServer.DisconnectData

        Dim rtdquoteItem As QuoteItem
        rtdquoteItem = cQuoteItems(CStr(TopicID))
        Dim strSymAndExch As String

        strSymAndExch = rtdquoteItem.strSymAndExch
        Dim rtdquote As QuoteData
        rtdquote = cQuotes(strSymAndExch)
        rtdquote.cQuoteItems.Remove(CStr(TopicID))
        cQuoteItems.Remove(CStr(TopicID))

    End Sub
    Function Heartbeat() As Integer Implements Excel.IRtdServer.Heartbeat
        Return 1
        'The return value to 1 will be returned. 
        'The process terminates when there is no return value, or when it is not 1 .

        '        A heartbeat is when the functioning of a server or service is checked. 
        '        The Excel RTD Server has a method called Heartbeat, which is checked at regular intervals.
    End Function
    ''' <summary>
    ''' quoteTopicsMutex guards cQuoteTopicsForUpdate while it is copied out and replaced.
    ''' </summary>
    Function RefreshData(ByRef TopicCount As Integer) As System.Array Implements Excel.IRtdServer.RefreshData
        'Getting the data from the object in the collection and populating into array
        quoteTopicsMutex.WaitOne()
        'This code gets the new quote values and disseminates them to the cells
        Dim values(1, cQuoteTopicsForUpdate.Count - 1) As Object
        Dim loopCount As Integer
        ' Row 0 holds topic IDs and row 1 holds values, one column per pending topic. The
        ' Collection is 1-based, hence loopCount - 1. With 3 pending topics the array is 2 x 3 and
        ' TopicCount is 3; with none it has no columns and TopicCount is 0.
        TopicCount = cQuoteTopicsForUpdate.Count
        For loopCount = 1 To TopicCount
            Dim curItem As QuoteItem
            curItem = cQuoteTopicsForUpdate(loopCount)
            values(0, loopCount - 1) = curItem.nTopicID
            values(1, loopCount - 1) = curItem.objData 'quote data
        Next
        cQuoteTopicsForUpdate = Nothing
        ' A fresh Collection empties the pending list, so each change is sent once.
        cQuoteTopicsForUpdate = New Collection
        quoteTopicsMutex.ReleaseMutex()
        'Return a 2-dimensional array to Excel
        Return values
    End Function
    Function ServerStart(ByVal CallbackObject As Microsoft.Office.Interop.Excel.IRTDUpdateEvent) As Integer Implements Microsoft.Office.Interop.Excel.IRtdServer.ServerStart
        ' Excel passes the callback used for UpdateNotify. Returning 1 reports a successful start.
        m_ExcelRTDUpdate = CallbackObject
        Return 1
    End Function
    Sub ServerTerminate() Implements Microsoft.Office.Interop.Excel.IRtdServer.ServerTerminate
        'If there is no cells that's referring to particular quotes, then we will stop referring
        'this quotable object
        m_ExcelRTDUpdate = Nothing
        ' Stopping the timer ends further notifications before all quotes are deregistered.
        If Not IsNothing(m_Timer) Then
            m_Timer.Stop()
        End If
        m_Timer = Nothing
        ' Nothing stays registered, so a server started later registers its quotes anew.
        cQuotes = New Collection
        cRequestedSnap = New Collection
        bRegisteredForMDX = False
        STIQuote.DeRegisterAllQuotes()
    End Sub
    Public Sub SetTimer(ByVal nMillisecs As Integer)
        ' A zero interval means no timer at all.
        If nMillisecs = 0 Then
            m_Timer = Nothing
            bThrottleOnIdle = True
        Else
            bThrottleOnIdle = False
            If Not IsNothing(m_Timer) Then
                ' Stopping before changing Interval and starting again makes the new period count
                ' from now.
                m_Timer.Stop()
                m_Timer.Interval = nMillisecs
                m_Timer.Start()
            Else
                m_Timer = New Timers.Timer(nMillisecs)
                m_Timer.Start()
            End If
        End If
    End Sub
    Public Sub QuoteUpdateNotify()
        ' This needs ServerStart to have run first, and ServerTerminate clears the callback.
        m_ExcelRTDUpdate.UpdateNotify()
    End Sub
    ''' <summary>
    ''' This runs on a thread-pool thread each tick. It sends at most one UpdateNotify per tick
    ''' however many quotes changed, and Excel then calls RefreshData to collect them.
    ''' </summary>
    Private Sub m_Timer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_Timer.Elapsed
        ' Notify Excel when quotes have been updated

        If bUpdateQuotes Then
            m_ExcelRTDUpdate.UpdateNotify()
            bUpdateQuotes = False
        End If

    End Sub
End Class
