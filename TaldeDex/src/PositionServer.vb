Imports System.Runtime.InteropServices
Imports BraveNex
<ComVisible(True)> _
<Guid("E53A5899-D861-4045-AEE1-CBFBF9B24258")> _
<ProgId("Position.Server")> _
Public Class PositionServer
    Implements Microsoft.Office.Interop.Excel.IRtdServer
    Dim m_ExcelRTDUpdate As Microsoft.Office.Interop.Excel.IRTDUpdateEvent
    Public Sub New()
        ' Stores this instance globally so other code can reach it, for example to call
        ' OnSTIPositionUpdate.
        RtdGlobal.PositionServer = Me
    End Sub
    ' RTD interface functions
    Public Function ConnectData(TopicID As Integer, ByRef Strings As System.Array, ByRef GetNewValues As Boolean) As Object Implements Microsoft.Office.Interop.Excel.IRtdServer.ConnectData
        Dim strSymInst As String, posData As PositionData, tempItem As PositionItem
        'only allows new values to be gotten
        GetNewValues = True
        'Strings(0) is symbol
        'Strings(1) is inst type
        'Strings(2) is account
        'Strings(3) is metric requested
        Dim strSym As String = Strings(0)
        Dim strInst As String = Strings(1)
        ' The account is upper-cased so that requests in different case share one entry. The item
        ' stores the upper-cased form too.
        Dim strAcct As String = UCase(Strings(2))
        Dim strMetric As String = Strings(3)

        Dim objAcct As Collection
        'If object has been previously created and stored in the map
        ' then we don't need to create the object

        If IsNothing(STIPosition) Or IsNothing(STIQuote) Then
            STIApp = New STIAppClass
            STIPosition = New STIPositionClass
            STIQuote = New STIQuoteClass
            bRTDEnabled = True
            STIApp.SetModeXML(True)
            RtdGlobal.ExcelHandle.OnAutoEnable()
        End If
        strSymInst = strSym + "_" + strInst
        If Lookup(cPositionMap, strSymInst, objAcct) Then
            If Lookup(objAcct, strAcct, posData) Then
                'Need to check to see that the requesting metric is there
                ' Items are kept per topic, so a second topic for the same metric (the account
                ' written in another case, say) gets its own item and is refreshed too.
                If Not Lookup(posData.cPositionItems, CStr(TopicID), tempItem) Then
                    'New TopicID
                    Dim strQuoteKey As String
                    tempItem = New PositionItem(strSym, strInst, strAcct, strMetric, TopicID)
                    posData.cPositionItems.Add(tempItem, CStr(TopicID))
                    ' Keyed by TopicID converted to text. DisconnectData looks up by
                    ' CStr(TopicID), so both forms must match.
                    cPositionItems.Add(tempItem, TopicID)
                    If IsQuoteRequired(strMetric, strSym, strInst) Then
                        strQuoteKey = "*"
                        If strInst = "O" Then strQuoteKey = "O"
                        ' Marking the snapshot before registering makes IsQuoteRequired return
                        ' False for later metrics on the same symbol. That way each symbol and
                        ' quote key is registered once. Options use key "O" and all others "*", so
                        ' "MSFT" with "O" gives "MSFT.O".
                        SetAt(cRequestedSnap, strSym + "." + strQuoteKey, True)
                        STIQuote.RegisterQuote(strSym, strQuoteKey)
                    End If
                End If
            Else
                Dim p As BraveNex.structSTIPositionUpdate
                p = STIPosition.GetPositionInfoStruct(strSym, strInst, strAcct)
                ' With no existing position, the struct comes back without account or symbol. They
                ' are filled in so the PositionData has its identity, and the
                ' symbol_instrument_account key is recorded in cLoadedPositions.
                If (p.bstrAcct = vbNullString) Or (p.bstrSym = vbNullString) Then
                    p.bstrAcct = strAcct
                    p.bstrSym = strSym
                    SetAt(cLoadedPositions, strSym + "_" + strInst + "_" + strAcct, strSym + "_" + strInst + "_" + strAcct)
                End If

                'Account not created yet
                posData = New PositionData
                ' The data must be stored and populated before the PositionItem is built, because
                ' its constructor reads the value through FindData.
                objAcct.Add(posData, strAcct)
                posData.OnPositionUpdate(p)
                'create new tempItem
                tempItem = New PositionItem(strSym, strInst, strAcct, strMetric, TopicID)
                posData.cPositionItems.Add(tempItem, CStr(TopicID))
                cPositionItems.Add(tempItem, TopicID)
                'New TopicID
                If IsQuoteRequired(strMetric, strSym, strInst) Then
                    Dim strQuoteKey As String = "*"
                    If strInst = "O" Then strQuoteKey = "O"
                    SetAt(cRequestedSnap, strSym + "." + strQuoteKey, True)
                    STIQuote.RegisterQuote(strSym, strQuoteKey)
                End If

            End If
        Else
            '  NEED TO CREATE BOTH objAcct and posData and item
            Dim p As structSTIPositionUpdate
            p = STIPosition.GetPositionInfoStruct(strSym, strInst, strAcct)
            If (p.bstrAcct = vbNullString) Or (p.bstrSym = vbNullString) Then
                p.bstrAcct = strAcct
                p.bstrSym = strSym
                SetAt(cLoadedPositions, strSym + "_" + strInst + "_" + strAcct, strSym + "_" + strInst + "_" + strAcct)
            End If

            objAcct = New Collection
            posData = New PositionData
            posData.OnPositionUpdate(p)
            objAcct.Add(posData, strAcct)
            ' Same ordering: the map entry must exist before the PositionItem reads its value.
            cPositionMap.Add(objAcct, strSymInst)
            'create new tempItem
            tempItem = New PositionItem(strSym, strInst, strAcct, strMetric, TopicID)
            posData.cPositionItems.Add(tempItem, CStr(TopicID))
            cPositionItems.Add(tempItem, TopicID)
            'New TopicID
            If IsQuoteRequired(strMetric, strSym, strInst) Then
                Dim strQuoteKey As String = "*"
                If strInst = "O" Then strQuoteKey = "O"
                SetAt(cRequestedSnap, strSym + "." + strQuoteKey, True)
                STIQuote.RegisterQuote(strSym, strQuoteKey)
            End If

        End If
        ' The flag keeps RegisterForPositions from being called more than once. It is checked
        ' for every topic, so a server started after ServerTerminate registers again even for
        ' positions already in the map.
        If Not bRegisteredForPositions Then
            STIPosition.RegisterForPositions()
            bRegisteredForPositions = True
        End If
        ' Here we actually give the topic id its data to display.
        Return tempItem.objData
    End Function

    Public Sub DisconnectData(TopicID As Integer) Implements Microsoft.Office.Interop.Excel.IRtdServer.DisconnectData
        Dim item As PositionItem = cPositionItems(CStr(TopicID))
        Dim strSym, strInst, strAcct As String
        strSym = item.strSymbol
        strInst = item.strInst
        strAcct = item.strAccount
        Dim objAcct As Collection = cPositionMap(strSym + "_" + strInst)
        Dim posData As PositionData = objAcct(strAcct)


        ' Only the item is removed. The PositionData, its account entry and any quote registration
        ' stay in place.
        posData.cPositionItems.Remove(CStr(TopicID))
        cPositionItems.Remove(CStr(TopicID))
    End Sub
    ' If heartbeat returns -1, then the sever is terminated
    Public Function Heartbeat() As Integer Implements Microsoft.Office.Interop.Excel.IRtdServer.Heartbeat
        ' Always 1, so Excel keeps the server running.
        Return 1
    End Function
    'Notification Function.. try to get away from using this, just use
    'the update mechanism to minimize the amount of ohysical calls to refresh
    Public Function RefreshData(ByRef TopicCount As Integer) As System.Array Implements Microsoft.Office.Interop.Excel.IRtdServer.RefreshData
        ' positionTopicsMutex is held while cPositionTopicsForUpdate is copied and replaced, so
        ' other holders of it cannot change it mid-copy. The result is 2 by N: row 0 holds TopicIDs
        ' and row 1 holds values. The 1-based Collection maps to 0-based columns, so 3 pending
        ' topics fill columns 0 to 2. With none pending, the array has no columns and TopicCount is 0.
        positionTopicsMutex.WaitOne()
        Dim values(1, cPositionTopicsForUpdate.Count - 1) As Object
        Dim maxTopic As Integer = cPositionTopicsForUpdate.Count()
        For i As Integer = 1 To maxTopic
            Dim tempItem As PositionItem = cPositionTopicsForUpdate.Item(i)
            values(0, i - 1) = tempItem.nTopicID
            values(1, i - 1) = tempItem.objData
        Next i
        TopicCount = maxTopic
        cPositionTopicsForUpdate = Nothing
        cPositionTopicsForUpdate = New Collection
        positionTopicsMutex.ReleaseMutex()
        Return values
    End Function
    Public Function ServerStart(CallbackObject As Microsoft.Office.Interop.Excel.IRTDUpdateEvent) As Integer Implements Microsoft.Office.Interop.Excel.IRtdServer.ServerStart
        m_ExcelRTDUpdate = CallbackObject
        Return 1
    End Function
    Public Sub ServerTerminate() Implements Microsoft.Office.Interop.Excel.IRtdServer.ServerTerminate
        m_ExcelRTDUpdate = Nothing
        bRegisteredForPositions = False
        STIPosition.DeRegisterPositions()
    End Sub
    Public Sub OnSTIPositionUpdate()
        ' Valid only between ServerStart and ServerTerminate, because m_ExcelRTDUpdate is Nothing
        ' outside them. UpdateNotify makes Excel call RefreshData.
        m_ExcelRTDUpdate.UpdateNotify()
    End Sub
    ''' <summary>
    ''' True only for a quote-dependent metric whose symbol and quote key are not yet in
    ''' cRequestedSnap. The suffix must match the "." plus quote key form used in ConnectData.
    ''' </summary>
    Public Function IsQuoteRequired(ByVal strRequested As String, ByVal strSym As String, ByVal strInstrument As String) As Boolean
        Dim s As String = ".*"
        If strInstrument = "O" Then s = ".O"
        Dim bReq As Boolean = strRequested = "fUnreal" _
                Or strRequested = "fDollarsTotalPL" _
                Or strRequested = "fLastPrice" _
                Or strRequested = "fClosePrice" _
                Or strRequested = "fChange" _
                Or strRequested = "fOPP"
        Dim q As Boolean
        Dim bFound As Boolean = Lookup(cRequestedSnap, strSym + s, q)
        If bReq And Not bFound Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
