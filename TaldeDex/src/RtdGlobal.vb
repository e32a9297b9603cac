' Holds the add-in's process-wide state and routes incoming quote and position events into it.
' Column choices, header flags and new-position placement are read from a $TaldeDex.ini file
' beside the assembly by LoadINISettings and written back by SaveINISettings, using the kernel32
' profile string APIs. Quote snapshot and update XML is deserialized and cached as QuoteData per
' "SYMBOL.EXCH" key in cQuotes. Position updates go into a two-level map keyed first by
' symbol_instrument and then by account. Lookup and SetAt wrap Collection access so that a missing
' key gives False or an insert instead of an error.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices

<GuidAttribute("53312f04-E957-4921-91FB-2AFFC180EECD"), ProgIdAttribute("TaldeDex.Global")> Module RtdGlobal
    Public Const SWP_NOMOVE As Integer = 2
    Public Const SWP_NOSIZE As Integer = 1
    Public Const HWND_TOPMOST As Integer = -1
    Public Const HWND_TOP As Integer = 0
    ''' <summary>
    ''' Value 3. Passed as wFlags to SetWindowPos, it keeps the window's position and size, so only
    ''' its Z-order changes, for example to HWND_TOPMOST (-1).
    ''' </summary>
    Public Const FLAGS As Integer = SWP_NOMOVE Or SWP_NOSIZE

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach to these sources; the shutdown
    ''' handler sets them to Nothing, which detaches those handlers.
    ''' </summary>
    Public WithEvents STIPosition As BraveNex.STIPosition
    Public WithEvents STIQuote As BraveNex.STIQuote
    Public STIApp As BraveNex.STIApp
    Public PositionServer As PositionServer
    Public QuoteServer As QuoteServer
    Public ExcelHandle As ExcelHandle
    Public bRTDEnabled As Boolean = False
    Public bThrottleOnIdle As Boolean = False
    Public formAbout As About
    Public formQuoteLink As QuoteLink
    Public formPositionLink As PositionLink
    Public formNewPositionSettings As NewPositionSettings
    Public formDragDropSettings As DragDropSettings
    Public formSettings As Settings
    Public cCurrentForms As New Collection 'For CurrentForms used for window tracking
    Public bPositionLinkGetAll As Boolean
    Public bPositionLinkHeaders As Boolean
    Public bPositionLinkAddNew As Boolean
    Public bQuoteLinkHeaders As Boolean
    Public bDragDropQuoteHeaders As Boolean
    Public bDragDropPositionHeaders As Boolean
    Public bNewPosSettingsInsertLast As Boolean
    Public bNewPosSettingsPasteLast As Boolean
    Public bNewPosSettingsInsertCustom As Boolean
    Public bNewPosSettingsPasteCustom As Boolean
    Public strPositionLinkUseText As String
    Public strNewPosSettingsCustomCell As String
    Public strCurMenuTitle As String
    Public strPrevMenuTitle As String

    Public strQuoteLinkCellRange As String
    Public strQuoteLinkPasteCell As String
    Public strPositionLinkCellRange As String
    Public strPositionLinkPasteCell As String

    ''' <summary>
    ''' Each column collection stores the column name as both item and key, so membership is tested
    ''' with Lookup; LoadINISettings fills them and SaveINISettings reads them back.
    ''' </summary>
    Public cQuoteLinkColumns As New Collection
    Public cPositionLinkColumns As New Collection
    Public cDragDropQuoteColumns As New Collection
    Public cDragDropPositionColumns As New Collection
    ''' <summary>
    ''' QuoteData objects keyed "SYMBOL.EXCH" from snapshots and updates, or "SYMBOL.*" for
    ''' indicator and imbalance updates.
    ''' </summary>
    Public cQuotes As New Collection
    Public cQuoteItems As New Collection
    ''' <summary>
    ''' Maps "symbol_instrument" to an inner Collection that maps account to PositionData.
    ''' </summary>
    Public cPositionMap As New Collection
    Public cPositionItems As New Collection
    Public cQuoteTopicsForUpdate As New Collection
    Public cPositionTopicsForUpdate As New Collection
    ''' <summary>
    ''' Symbol-keyed maps overwritten through SetAt on each indicator or imbalance update, so each
    ''' holds only the latest value per symbol.
    ''' </summary>
    Public cMDXSymbols As New Collection
    Public cIndHighMap As New Collection
    Public cIndLowMap As New Collection
    Public cImbalanceMap As New Collection
    Public cRequestedSnap As New Collection
    ''' <summary>
    ''' Set by the first quote snapshot after registering for market-data extension messages, so
    ''' that registration happens once.
    ''' </summary>
    Public bRegisteredForMDX As Boolean = False
    ''' <summary>
    ''' Every "symbol_instrument_account" seen so far, used to detect the first update for a
    ''' position.
    ''' </summary>
    Public cPositionSymAcct As New Collection
    Public cLoadedPositions As New Collection

    ''' <summary>
    ''' Once set, OnConnectionError shows no further message boxes.
    ''' </summary>
    Public bErrorNotified As Boolean = False

    Public quoteTopicsMutex As New System.Threading.Mutex()
    Public positionTopicsMutex As New System.Threading.Mutex()
    Public bUpdateQuotes As Boolean = False

    Public bRegisteredForPositions As Boolean = False

    ''' <summary>
    ''' Declared Unicode with the W aliases so strings are marshalled as UTF-16; the read call
    ''' writes into a caller-supplied string buffer.
    ''' </summary>
    Private Declare Unicode Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Public Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    Public Sub OnConnectionError()
        If Not bErrorNotified Then
            MsgBox("An error has occured in the RTD component.  Please ensure that you have a valid " & vbCrLf & "ActiveX connection.  Save your data and restart Excel.", MsgBoxStyle.Exclamation)
            bErrorNotified = True
        End If
    End Sub

    Private Function App_Path() As String
        ' The ini file name is appended directly to this path.
        Return AppDomain.CurrentDomain.BaseDirectory
    End Function
    'Write values to the ini file
    'Section = name of the section of the ini file you are writing to
    'Key = key to save
    'Value = Value associated with key
    'Example: WriteIniString("Quote", "Last Price", True)
    Private Function WriteINIString(ByVal strSection As String, ByVal strKey As String, ByVal strValue As String) As Boolean
        Dim strTmp As String
        ' Every call targets the same ini file; the Boolean return value is never assigned.
        strTmp = App_Path() & "$TaldeDex.ini"
        WritePrivateProfileString(strSection, strKey, strValue, strTmp)
    End Function
    'Read Ini String
    'strSection = name of the section of the ini file you are querying
    'strKey = key to retrieve
    'strDefault = default value to return if key is empty or does not exist
    'Example: Dim strDefaultLastPrice As String = ReadIniString("Column Defaults", "Last Price", "False")
    Private Function ReadINIString(ByVal strSection As String, ByVal strKey As String, ByVal strDefault As String) As String
        ' A 64-space buffer receives the value; the API returns how many characters it copied, and
        ' Left$ cuts the buffer to that count. A stored "True" returns 4 and gives "True"; a
        ' missing key copies strDefault instead.
        Dim sRet As String, lSize As Integer = 64, lResult As Integer, strTmp As String
        sRet = Space(lSize)
        strTmp = App_Path() & "$TaldeDex.ini"
        lResult = GetPrivateProfileString(strSection, strKey, strDefault, sRet, lSize, strTmp)
        ReadINIString = Left$(sRet, lResult)
    End Function
    'Load Column Defaults
    'Load global variables that hold column settings in Defaults ini file
    Public Sub LoadINISettings()
        Dim strSection As String
        Dim strKey As String
        Dim strDefault As String
        Dim i As Integer
        ' Makes sure an empty ini file exists before any reads.
        If Not File.Exists(App_Path() & "$TaldeDex.ini") Then
            Dim sr As StreamWriter = File.CreateText(App_Path() & "$TaldeDex.ini")
            sr.Close()
        End If
        ' These names are both the ini keys and the collection keys; SaveINISettings holds the
        ' same list, so the two must be kept in step.
        Dim strQuoteNames() As String = _
            {"Symbol", "Last Price", "Bid Price", "Ask Price", "Change", _
            "%Change", "Last Size", "Bid Size", "Ask Size", "High", "Low", "Open", "Close", _
            "Volume", "Last Time", "Avg Vol", "Ind High", "Ind Low", "Imbalance", "52Wk High", "52Wk Low", "EPS", "PE", "ShrsOut", _
            "Mkt Cap", "Beta", "ExDivDate", "DivFreq", "SpCode", "Cusip", "DivAmt", "VWAP"}
        Dim strPositionNames() As String = {"Symbol", "Account", "Qty Bot", "Qty Sld", "Pos", _
            "$Unreal", "$Real", "Trds", "$Bot", "$Sld", "$SldLong", "$SldShort", "QtySldLong", "QtySldShort", "$Total P/L", "Opg Pos", "Last Price", "Close Price", _
            "Change", "PosAvgPrc", "OPP", "$CurNetLiq"}

        'Quote Link - sheet column settings
        strSection = "QuoteLink"

        ' Any stored value other than "0" enables a column, and a missing key returns the default
        ' "0", so it stays off. The collections must start empty, because adding a key that is
        ' already present raises an error.
        For i = 0 To strQuoteNames.Length - 1
            strKey = strQuoteNames(i)
            strDefault = "0"
            If ReadINIString(strSection, strKey, strDefault) <> "0" Then
                cQuoteLinkColumns.Add(strKey, strKey, Nothing, Nothing)
            End If
        Next

        strKey = "QuoteLinkHeaders"
        strDefault = "False"
        ' ToBool turns "True" or "1" into True, so both the written Boolean text and the 1/0 style
        ' work.
        bQuoteLinkHeaders = ToBool(ReadINIString(strSection, strKey, strDefault))

        'Position Link - sheet column settings
        strSection = "PositionLink"

        For i = 0 To strPositionNames.Length - 1
            strKey = strPositionNames(i)
            strDefault = "0"
            If ReadINIString(strSection, strKey, strDefault) <> "0" Then
                cPositionLinkColumns.Add(strKey, strKey, Nothing, Nothing)
            End If
        Next

        strKey = "PositionLinkHeaders"
        strDefault = "False"
        bPositionLinkHeaders = ToBool(ReadINIString(strSection, strKey, strDefault))

        strKey = "PositionLinkGetAll"
        strDefault = "True"
        bPositionLinkGetAll = ToBool(ReadINIString(strSection, strKey, strDefault))

        strKey = "PositionLinkAddNew"
        strDefault = "False"
        bPositionLinkAddNew = ToBool(ReadINIString(strSection, strKey, strDefault))

        strKey = "PositionLinkUseText"
        ' The default is used whenever the key is missing from the ini file.
        strDefault = "Symbol & Account"
        strPositionLinkUseText = ReadINIString(strSection, strKey, strDefault)

        'Drag and Drop Quotes - sheet column settings
        strSection = "DragDropQuotes"

        For i = 0 To strQuoteNames.Length - 1
            strKey = strQuoteNames(i)
            strDefault = "0"
            If ReadINIString(strSection, strKey, strDefault) <> "0" Then
                cDragDropQuoteColumns.Add(strKey, strKey, Nothing, Nothing)
            End If
        Next

        strKey = "DragDropQuoteHeaders"
        strDefault = "False"
        bDragDropQuoteHeaders = ToBool(ReadINIString(strSection, strKey, strDefault))

        'Drag and Drop Positions - sheet column settings
        strSection = "DragDropPositions"

        For i = 0 To strPositionNames.Length - 1
            strKey = strPositionNames(i)
            strDefault = "0"
            If ReadINIString(strSection, strKey, strDefault) <> "0" Then
                cDragDropPositionColumns.Add(strKey, strKey, Nothing, Nothing)
            End If
        Next

        strKey = "DragDropPositionHeaders"
        strDefault = "False"
        bDragDropPositionHeaders = ToBool(ReadINIString(strSection, strKey, strDefault))

        'New Positions Settings
        strSection = "NewPositionsSettings"

        strKey = "NewPosSettingsInsertLast"
        strDefault = "True"
        bNewPosSettingsInsertLast = ToBool(ReadINIString(strSection, strKey, strDefault))

        strKey = "NewPosSettingsPasteLast"
        strDefault = "False"
        bNewPosSettingsPasteLast = ToBool(ReadINIString(strSection, strKey, strDefault))

        strKey = "NewPosSettingsInsertCustom"
        strDefault = "False"
        bNewPosSettingsInsertCustom = ToBool(ReadINIString(strSection, strKey, strDefault))

        strKey = "NewPosSettingsPasteCustom"
        strDefault = "False"
        bNewPosSettingsPasteCustom = ToBool(ReadINIString(strSection, strKey, strDefault))

        strKey = "NewPositionSettingsCustomCell"
        strDefault = ""
        ' An empty default leaves no custom cell set.
        strNewPosSettingsCustomCell = ReadINIString(strSection, strKey, strDefault)

        'Startup
        strSection = "Title"
        strKey = "PreviousTitle"
        strDefault = "TaldeDex"
        ' SaveINISettings writes strCurMenuTitle under this key, so the title current at save time
        ' becomes the previous title at the next load.
        strPrevMenuTitle = ReadINIString(strSection, strKey, strDefault)
    End Sub
    'Save column settings to ini file
    Public Sub SaveINISettings()
        Dim strSection As String, strKey As String, strValue As String, strDefault As String
        Dim i As Integer

        ' Same existence check as in LoadINISettings, so saving also works when no ini file exists
        ' yet.
        If Not File.Exists(App_Path() & "$TaldeDex.ini") Then
            Dim sr As StreamWriter = File.CreateText(App_Path() & "$TaldeDex.ini")
            sr.Close()
        End If
        Dim strQuoteNames() As String = _
            {"Symbol", "Last Price", "Bid Price", "Ask Price", "Change", _
            "%Change", "Last Size", "Bid Size", "Ask Size", "High", "Low", "Open", "Close", _
            "Volume", "Last Time", "Avg Vol", "Ind High", "Ind Low", "Imbalance", "52Wk High", "52Wk Low", "EPS", "PE", "ShrsOut", _
            "Mkt Cap", "Beta", "ExDivDate", "DivFreq", "SpCode", "Cusip", "DivAmt", "VWAP"}
        Dim strPositionNames() As String = {"Symbol", "Account", "Qty Bot", "Qty Sld", "Pos", _
            "$Unreal", "$Real", "Trds", "$Bot", "$Sld", "$SldLong", "$SldShort", "QtySldLong", "QtySldShort", "$Total P/L", "Opg Pos", "Last Price", "Close Price", _
            "Change", "PosAvgPrc", "OPP", "$CurNetLiq"}

        'Quote Link - sheet column settings
        strSection = "QuoteLink"

        For i = 0 To strQuoteNames.Length - 1
            strKey = strQuoteNames(i)
            strDefault = "0"
            ' Only the True/False result matters; strValue just receives the item, which is the
            ' column name itself.
            If Lookup(cQuoteLinkColumns, strKey, strValue) Then
                strDefault = "1"
            End If
            ' Every known column is written as "1" or "0", so columns removed since the last save
            ' are switched off rather than left stale.
            WriteIniString(strSection, strKey, strDefault)
        Next

        strKey = "QuoteLinkHeaders"
        ' The Boolean becomes "True" or "False" when passed as a String, which ToBool reads back.
        WriteIniString(strSection, strKey, bQuoteLinkHeaders)

        'Position Link - sheet column settings
        strSection = "PositionLink"

        For i = 0 To strPositionNames.length - 1
            strKey = strPositionNames(i)
            strDefault = "0"
            If Lookup(cPositionLinkColumns, strKey, strValue) Then
                strDefault = "1"
            End If
            WriteIniString(strSection, strKey, strDefault)
        Next

        strKey = "PositionLinkHeaders"
        WriteIniString(strSection, strKey, bPositionLinkHeaders)

        strKey = "PositionLinkGetAll"
        WriteIniString(strSection, strKey, bPositionLinkGetAll)

        strKey = "PositionLinkAddNew"
        WriteIniString(strSection, strKey, bPositionLinkAddNew)

        strKey = "PositionLinkUseText"
        WriteIniString(strSection, strKey, strPositionLinkUseText)

        'Drag and Drop Quotes - sheet column settings
        strSection = "DragDropQuotes"

        For i = 0 To strQuoteNames.Length - 1
            strKey = strQuoteNames(i)
            strDefault = "0"
            If Lookup(cDragDropQuoteColumns, strKey, strValue) Then
                strDefault = "1"
            End If
            WriteIniString(strSection, strKey, strDefault)
        Next

        strKey = "DragDropQuoteHeaders"
        WriteIniString(strSection, strKey, bDragDropQuoteHeaders)

        'Drag and Drop Positions - sheet column settings
        strSection = "DragDropPositions"

        For i = 0 To strPositionNames.Length - 1
            strKey = strPositionNames(i)
            strDefault = "0"
            If Lookup(cDragDropPositionColumns, strKey, strValue) Then
                strDefault = "1"
            End If
            WriteIniString(strSection, strKey, strDefault)
        Next

        strKey = "DragDropPositionHeaders"
        WriteIniString(strSection, strKey, bDragDropPositionHeaders)

        'New Positions Settings
        strSection = "NewPositionsSettings"

        strKey = "NewPosSettingsInsertLast"
        WriteIniString(strSection, strKey, bNewPosSettingsInsertLast)

        strKey = "NewPosSettingsPasteLast"
        WriteIniString(strSection, strKey, bNewPosSettingsPasteLast)

        strKey = "NewPosSettingsInsertCustom"
        WriteIniString(strSection, strKey, bNewPosSettingsInsertCustom)

        strKey = "NewPosSettingsPasteCustom"
        WriteIniString(strSection, strKey, bNewPosSettingsPasteCustom)

        strKey = "NewPositionSettingsCustomCell"
        WriteIniString(strSection, strKey, strNewPosSettingsCustomCell)

        'Startup
        strSection = "Title"
        strKey = "PreviousTitle"
        ' Stores the current title under PreviousTitle; LoadINISettings loads it into
        ' strPrevMenuTitle.
        WriteIniString(strSection, strKey, strCurMenuTitle)
    End Sub
    'Processes the string representation of the True/False value for the .ini file
    'Returns a boolean
    Public Function ToBool(ByVal strValue As String) As Boolean
        ' Only "True" or "1" map to True; empty text and any other value give False.
        If strValue = "True" Or strValue = "1" Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Sub TraceFile(ByVal output As String)

        ' Each call opens the fixed trace path, appends one line and closes it, so the output
        ' survives a crash at the cost of one open per line.
        If Not File.Exists("C:\TraceFile.txt") Then
            Dim sr As StreamWriter = File.CreateText("C:\TraceFile.txt")
            sr.Close()
        End If

        ' Append mode places the stream at the end of the file, so earlier lines are kept.
        Dim fs As New FileStream("C:\TraceFile.txt", FileMode.Append)
        Dim sw As New StreamWriter(fs)

        With sw
            .WriteLine(output)
            ' Closing the writer flushes it and also closes the underlying FileStream.
            .Close()
        End With
    End Sub
    Public Sub CreateTraceFile()
        ' Both branches leave an empty trace file, clearing earlier output.
        If File.Exists("C:\TraceFile.txt") Then
            File.Delete("C:\TraceFile.txt")
            File.Create("C:\TraceFile.txt").Close()
        Else
            File.Create("C:\TraceFile.txt").Close()
        End If
    End Sub
    Private Sub STIQuote_OnSTIShutdown() Handles STIQuote.OnSTIShutdown
        ' ExcelHandle is told first, while the source references are still set; the globals are
        ' cleared only after that.
        ExcelHandle.OnSTIShutdown()

        STIQuote = Nothing
        STIPosition = Nothing
        STIApp = Nothing
        bRTDEnabled = False

    End Sub

    Private Sub STIQuote_OnSTIQuoteSnapXML(ByRef bstrQuote As String) Handles STIQuote.OnSTIQuoteSnapXML
        ' The event carries XML text, deserialized here into the snapshot structure; the Object
        ' returned by Deserialize is converted by implicit assignment.
        Dim snapserializer As New XmlSerializer(GetType(BraveNex.structSTIQuoteSnap))
        Dim snapstringreader As New StringReader(bstrQuote)
        Dim snapstructure As BraveNex.structSTIQuoteSnap = snapserializer.Deserialize(snapstringreader)
        snapstringreader.Close()

        Dim quote As QuoteData
        ' For example symbol "IBM" on exchange "N" gives the key "IBM.N", the same form used by
        ' the update handler.
        Dim strKey As String = snapstructure.bstrSymbol & "." & snapstructure.bstrExch
        ' The first snapshot registers for market-data extension messages on all symbols; the flag
        ' stops repeat registrations.
        If bRegisteredForMDX = False Then
            Dim stiMDX As BraveNex.structSTIMdxRegEx
            stiMDX.bReg = True
            stiMDX.bAllSyms = True
            stiMDX.bNewOnly = 0
            stiMDX.bstrExchanges = ""
            stiMDX.bstrMsgTypes = ""
            STIQuote.RegisterMdxEx(stiMDX)

            bRegisteredForMDX = True
        End If

        ' A QuoteData is created the first time a key is seen, so the snapshot is always applied
        ' to a cached object.
        If Not Lookup(cQuotes, strKey, quote) Then
            quote = New QuoteData()
            cQuotes.Add(quote, strKey)
        End If
        quote.OnQuoteSnap(snapstructure)

    End Sub

    Private Sub STIQuote_OnSTIQuoteUpdateXML(ByRef bstrQuote As String) Handles STIQuote.OnSTIQuoteUpdateXML
        Dim updserializer As New XmlSerializer(GetType(BraveNex.structSTIQuoteUpdate))
        Dim updstringreader As New StringReader(bstrQuote)
        Dim updstructure As BraveNex.structSTIQuoteUpdate = updserializer.Deserialize(updstringreader)
        updstringreader.Close()

        Dim quote As QuoteData
        Dim strKey As String = updstructure.bstrSymbol & "." & updstructure.bstrExch
        ' Any nonzero validity flag counts as carrying indicator values.
        Dim bIndicators As Boolean = updstructure.bValidIndicators <> 0

        If bIndicators Then
            ' Indicator data is filed under "SYMBOL.*" whatever the exchange, e.g. "IBM.*", and
            ' the high and low also go to the per-symbol maps.
            strKey = updstructure.bstrSymbol & ".*"
            SetAt(cIndHighMap, updstructure.bstrSymbol, updstructure.fIndicatorHigh)
            SetAt(cIndLowMap, updstructure.bstrSymbol, updstructure.fIndicatorLow)
            SetAt(cMDXSymbols, updstructure.bstrSymbol, updstructure.bstrSymbol)
        End If

        ' Message types 1 and 2 take the imbalance branch; if both branches run, the key is
        ' "SYMBOL.*" either way.
        Dim bImbalance As Boolean = (updstructure.nMdxMsgType = 1) Or (updstructure.nMdxMsgType = 2)
        If bImbalance Then
            strKey = updstructure.bstrSymbol & ".*"
            ' The imbalance is widened to Double before it is stored in cImbalanceMap.
            Dim dImbalance As Double = updstructure.nImbalance

            SetAt(cImbalanceMap, updstructure.bstrSymbol, dImbalance)
            SetAt(cMDXSymbols, updstructure.bstrSymbol, updstructure.bstrSymbol)
        End If

        ' Same lookup-or-create step as for snapshots, so the update reaches an existing or new
        ' QuoteData.
        If Not Lookup(cQuotes, strKey, quote) Then
            quote = New QuoteData()
            cQuotes.Add(quote, strKey)
        End If
        quote.OnQuoteUpdate(updstructure)
    End Sub

    Private Sub STIPosition_OnSTIPositionUpdateXML(ByRef bstrPosition As String) Handles STIPosition.OnSTIPositionUpdateXML
        Dim updserializer As New XmlSerializer(GetType(BraveNex.structSTIPositionUpdate))
        Dim updstringreader As New StringReader(bstrPosition)
        Dim updstructure As BraveNex.structSTIPositionUpdate = updserializer.Deserialize(updstringreader)
        updstringreader.Close()

        Dim position As PositionData
        Dim symAcctMap As Collection
        ' The outer key is "SYM_INST", symbol and instrument joined by an underscore; the account
        ' is the key of the inner collection.
        Dim strKey As String = updstructure.bstrSym & "_" & updstructure.bstrInstrument


        ' A symbol_instrument pair seen for the first time gets a new inner map holding its first
        ' account; a known pair only gets a PositionData added when the account is new.
        If Not Lookup(cPositionMap, strKey, symAcctMap) Then
            symAcctMap = New Collection
            position = New PositionData()
            symAcctMap.Add(position, updstructure.bstrAcct)
            cPositionMap.Add(symAcctMap, strKey)
        Else
            If Not Lookup(symAcctMap, updstructure.bstrAcct, position) Then
                position = New PositionData()
                symAcctMap.Add(position, updstructure.bstrAcct)
            End If

        End If

        position.OnPositionUpdate(updstructure)

        ' A position that sets bLast marks the end of the position feed for ExcelHandle, which is
        ' flagged and then notified.
        If position.bLast Then
            ExcelHandle.bGotAllPositions = True
            ExcelHandle.OnGotLastPosition()
        End If

        ' Built from the PositionData fields after the update has been applied to it.
        Dim strSymAcct As String = position.strSymbol & "_" & position.strInstrument & "_" & position.strAcct

        ' Only the first sighting of a symbol_instrument_account is recorded. It produces a
        ' new-position callback only when adding new rows is enabled, the message is not a
        ' snapshot, and the key is not in cLoadedPositions.
        If Not Lookup(cPositionSymAcct, strSymAcct, Nothing) Then
            cPositionSymAcct.Add(strSymAcct, strSymAcct)
            If bPositionLinkAddNew And Not position.bMsgSnapShot _
                And Not Lookup(cLoadedPositions, strSymAcct, strSymAcct) Then
                ExcelHandle.OnNewPosition(position.strSymbol, position.strInstrument, position.strAcct)
            End If
        End If
        ' PositionServer may not exist yet; it is notified only once created.
        If Not IsNothing(PositionServer) Then
            PositionServer.OnSTIPositionUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Splits an entered symbol into symbol and exchange through the ByRef arguments, defaulting
    ''' the exchange to "*". For "IBM.N" the first dot is at 4 and the length is 5, a difference of
    ''' 1, so strSym becomes "IBM" and strExch "N". "BRK.A.N" (dot at 4, length 7) and symbols
    ''' starting "$" or "=" stay unchanged with "*".
    ''' </summary>
    Public Function GetSymAndExch(ByRef strSym As String, ByRef strExch As String, ByVal strEnteredAs As String)

        strSym = strEnteredAs
        strExch = "*"

        Dim nPos As Integer
        Dim nLen As Integer

        ' Futures are never split, so a symbol such as "/ES.Z" keeps its dot.
        If (SymIsFuture(strEnteredAs) = False) Then
            nPos = InStr(strEnteredAs, ".")
            nLen = Len(strEnteredAs)
            If (nPos > 0) And ((nLen - nPos) = 1) And Not strSym(0) = "$" And Not strSym(0) = "=" Then
                strExch = Right$(strSym, 1)
                strSym = Left$(strEnteredAs, nPos - 1)
            End If
        End If
    End Function
    ''' <summary>
    ''' Uppercases the symbol only when no character is already unchanged by UCase, apart from
    ''' digits, "." and "/". So "ibm" becomes "IBM", while "IBm" stays as typed because "I" is
    ''' already uppercase. The exchange is always uppercased.
    ''' </summary>
    Public Function FormatSymAndExch(ByRef strSym As String, ByRef strExch As String)

        Dim i As Integer
        Dim nLen As Integer = strSym.Length
        Dim bUCase As Boolean = True

        For i = 0 To nLen - 1
            Dim ch As String = strSym(i)
            Dim uc As String = UCase(strSym(i))
            If Not Char.IsDigit(strSym(i)) And ch = uc And ch <> "." And ch <> "/" Then
                bUCase = False
                Exit For
            End If
        Next

        If bUCase Then
            strSym = UCase(strSym)
        End If

        strExch = UCase(strExch)

        ' A 7-character symbol with "/" at index 3, such as "EUR/USD", gets the exchange "X" in
        ' place of whatever was entered.
        If strSym.Length = 7 And strSym.IndexOf("/") = 3 Then
            strExch = "X"
        End If
    End Function
    'Future - / at beginning of symbol
    'Otherwise - if numbers contained in symbol
    Public Function SymIsFuture(ByRef strSym As String) As Boolean

        Dim i As Integer
        Dim astrNum() As String = {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}

        Dim nLen As Integer = Len(strSym)

        ' This length test runs first, so a symbol of 12 or more characters is never treated as a
        ' future, even if it starts with "/" or has digits.
        If (nLen >= 12) Then
            Return False
        End If

        If strSym(0) = "/" Then
            Return True
        End If

        ' InStr returns the 1-based position, or 0 when absent, so any single digit anywhere makes
        ' the symbol count as a future; "ES1" gives True and "IBM" gives False.
        For i = 0 To astrNum.GetLength(0) - 1
            If Not (InStr(strSym, astrNum(i)) < 1) Then
                Return True
            End If
        Next

        Return False

    End Function
    ''' <summary>
    ''' Returns the argument unchanged.
    ''' </summary>
    Public Function GetRegistryKeyName(ByVal strDefault As String) As String
        Return strDefault
    End Function
    'Checks if key exists in collection. 
    ' If it exists, sets the objItem equal to it.
    'Returns a value of whether key exists or not
    Public Function Lookup(ByRef cCollection As Collection, ByRef objKey As Object, ByRef objItem As Object) As Boolean
        ' The Collection indexer raises an error for a missing key; the Catch turns any such error
        ' into False and leaves objItem as it was. Callers that need only the check pass Nothing
        ' as objItem.
        Try
            objItem = cCollection(objKey)
            Lookup = True
        Catch
            Lookup = False
        End Try
    End Function

    ''' <summary>
    ''' Replaces or inserts. Remove raises when the key is absent, and the Catch then adds the item.
    ''' A replaced item goes to the end of the collection's order.
    ''' </summary>
    Public Function SetAt(ByRef cCollection As Collection, ByRef objKey As Object, ByRef objItem As Object)
        Try
            cCollection.Remove(objKey)
            cCollection.Add(objItem, objKey)
        Catch
            cCollection.Add(objItem, objKey)
        End Try
    End Function
End Module
