Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports BraveNex
Imports System.Runtime.InteropServices

''' <summary>
''' COM-visible helper behind the add-in's menu. It builds RTD quote and position formulas into
''' the active sheet and reacts to Excel sheet events.
''' </summary>
<Guid("DC9711C9-628C-4C44-9EE0-FD0422EEE774")> _
<ProgId("TaldeDex.ExcelHandle")> _
Public Class ExcelHandle

    ''' <summary>
    ''' Captures the sheet and workbook that are active at creation. The activate event handlers
    ''' keep them current afterwards.
    ''' </summary>
    Public Sub New(ByRef applicationObject As Excel.Application)
        m_ExcelApp = applicationObject
        m_Worksheet = m_ExcelApp.ActiveSheet
        m_Workbook = m_ExcelApp.ActiveWorkbook
        m_bGotAllPositions = False
    End Sub

    ''' <summary>
    ''' Controls are looked up by caption. This needs the toggle to read "Enable RTD", while
    ''' OnSTIShutdown needs "Disable RTD", so the two must alternate or the lookup fails.
    ''' </summary>
    Public Sub OnAutoEnable()
        Dim popup As CommandBarPopup = CType(ExcelApp.CommandBars("Worksheet Menu Bar").Controls(RtdGlobal.strCurMenuTitle), CommandBarPopup)
        Dim buttonEnable As CommandBarButton = CType(popup.Controls("Enable RTD"), CommandBarButton)
        Dim buttonQuoteLink As CommandBarButton = CType(popup.Controls("Quote Server..."), CommandBarButton)
        Dim buttonPositionLink As CommandBarButton = CType(popup.Controls("Position Server..."), CommandBarButton)
        Dim buttonDragDrop As CommandBarButton = CType(popup.Controls("Drag 'n Drop..."), CommandBarButton)

        buttonEnable.Caption = "Disable RTD"
        buttonEnable.Enabled = True
        buttonQuoteLink.Enabled = True
        buttonPositionLink.Enabled = True
        buttonDragDrop.Enabled = True
    End Sub

    ''' <summary>
    ''' Only the toggle is left enabled, so the server and drag-and-drop dialogs can't be opened
    ''' until RTD is enabled again.
    ''' </summary>
    Public Sub OnSTIShutdown()
        Dim popup As CommandBarPopup = CType(ExcelApp.CommandBars("Worksheet Menu Bar").Controls(RtdGlobal.strCurMenuTitle), CommandBarPopup)
        Dim buttonEnable As CommandBarButton = CType(popup.Controls("Disable RTD"), CommandBarButton)
        Dim buttonQuoteLink As CommandBarButton = CType(popup.Controls("Quote Server..."), CommandBarButton)
        Dim buttonPositionLink As CommandBarButton = CType(popup.Controls("Position Server..."), CommandBarButton)
        Dim buttonDragDrop As CommandBarButton = CType(popup.Controls("Drag 'n Drop..."), CommandBarButton)

        buttonEnable.Caption = "Enable RTD"
        buttonEnable.Enabled = True
        buttonQuoteLink.Enabled = False
        buttonPositionLink.Enabled = False
        buttonDragDrop.Enabled = False
    End Sub

    ''' <summary>
    ''' ThrottleInterval is Excel's minimum time between RTD updates, and the quote server's
    ''' timer is kept at the same value. Only Quote.Server is told of the change.
    ''' </summary>
    Public Sub SetRTDThrottleInterval(ByVal nMillisecs As Integer)
        ' basically, vba pull directly from excel object model
        ExcelApp.RTD.ThrottleInterval = nMillisecs
        ' now if the QuoteServer exists, let it know about the changed interval
        If Not IsNothing(RtdGlobal.QuoteServer) Then
            ' When no quote server exists yet, only Excel's setting changes.
            RtdGlobal.QuoteServer.SetTimer(nMillisecs)
        End If
    End Sub

    Public Sub OnQuoteLinkConnect()
        Dim listSheetSym As New Collection  ' strFormattedSym & " (" & strFormattedExch & ")"
        Dim i As Integer, k As Integer
        Dim nCurrentRow As Integer, nCurrentColumn As Integer

        ' NOTE: NOV2004 ADDING STUFF FOR HEADERS
        ' grab our starting cell
        nCurrentRow = Worksheet.Range(RtdGlobal.strQuoteLinkPasteCell).Row
        nCurrentColumn = Worksheet.Range(RtdGlobal.strQuoteLinkPasteCell).Column

        ' first, get the range the user wants to place rows for the quotes
        Worksheet.Range(RtdGlobal.strQuoteLinkCellRange).Select()
        Dim rngArea As Range
        ' The list is read through ExcelApp.Selection, so the range has to be selected first,
        ' which also moves the user's selection.
        For Each rngArea In ExcelApp.Selection
            ' Blank cells are skipped, so quote rows are packed with no gaps. Repeated symbols
            ' are not removed and get a row each.
            If rngArea.Text <> "" Then
                listSheetSym.Add(rngArea.Text)
            End If
        Next

        If RtdGlobal.bQuoteLinkHeaders Then
            ' we will now put headers
            For i = 0 To RtdGlobal.cQuoteLinkColumns.Count - 1
                ' Column names are read from index 1 up while i runs from 0, so i doubles as
                ' the column offset from the paste cell.
                Worksheet.Cells(nCurrentRow, nCurrentColumn + i).Formula = RtdGlobal.cQuoteLinkColumns(i + 1)
                ' Headers over value columns are right-aligned to sit above the numbers. The
                ' Symbol header keeps the default alignment.
                If RtdGlobal.cQuoteLinkColumns(i + 1) <> "Symbol" Then
                    Worksheet.Cells(nCurrentRow, nCurrentColumn + i).HorizontalAlignment = Excel.Constants.xlRight
                End If
            Next
            ' With headers on, data rows start under the header row; otherwise they start at
            ' the paste cell itself.
            nCurrentRow = nCurrentRow + 1
        End If


        For i = 0 To listSheetSym.Count - 1                             ' for every row we need...
            Dim strSheetSym As String = CStr(listSheetSym(i + 1))       ' full sym and exch for 1 row
            Dim strFormattedSym As String, strFormattedExch As String   ' current splitted row
            RtdGlobal.GetSymAndExch(strFormattedSym, strFormattedExch, strSheetSym)
            RtdGlobal.FormatSymAndExch(strFormattedSym, strFormattedExch)
            ' Quote formulas take "*" in place of "X". Position formulas keep "X" as it is.
            If strFormattedExch = "X" Then
                strFormattedExch = "*"
            End If
            For k = 0 To RtdGlobal.cQuoteLinkColumns.Count - 1          ' for every column placed by the user...
                If RtdGlobal.cQuoteLinkColumns(k + 1) = "Symbol" Then
                    Worksheet.Cells(nCurrentRow + i, nCurrentColumn + k).Formula = strSheetSym
                Else
                    Worksheet.Cells(nCurrentRow + i, nCurrentColumn + k).Formula = QuoteFormula(strFormattedSym, strFormattedExch, RtdGlobal.cQuoteLinkColumns(k + 1))
                End If
                ' These three fields map to str values in QuoteRequested, which Excel
                ' left-aligns as text. Right-aligning keeps them in line with the numeric
                ' columns.
                If RtdGlobal.cQuoteLinkColumns(k + 1) = "Last Time" Or RtdGlobal.cQuoteLinkColumns(k + 1) = "ExDivDate" Or RtdGlobal.cQuoteLinkColumns(k + 1) = "Cusip" Then
                    Worksheet.Cells(nCurrentRow + i, nCurrentColumn + k).HorizontalAlignment = Excel.Constants.xlRight
                End If
            Next
        Next
    End Sub

    Public Sub OnPositionLinkConnect()
        Dim listSheetSym As New Collection      ' strFormattedSym w/ .O
        Dim listSheetAcct As New Collection     ' strAcct
        Dim nCurrentRow As Integer = Worksheet.Range(RtdGlobal.strPositionLinkPasteCell).Row
        Dim nCurrentColumn As Integer = Worksheet.Range(RtdGlobal.strPositionLinkPasteCell).Column
        Dim i As Integer, j As Integer
        Dim nMaxCount As Integer

        ' Get All, Symbol Only and Account Only all read cPositionMap, so they wait for the
        ' full position set. Symbol & Account reads its pairs straight from the sheet and
        ' never waits.
        If RtdGlobal.bPositionLinkGetAll Then
            If Not bGotAllPositions Then
                ' Nothing has been written before this exit. The sheet stays untouched until
                ' OnGotLastPosition calls back and this routine runs again from the top.
                strWaitingState = "GetAll"  ' we want the state machine to call us back when we got the state

                ' The registration flag lives in RtdGlobal, so registration happens once
                ' however many modes or re-runs end up waiting.
                If Not RtdGlobal.bRegisteredForPositions Then
                    RtdGlobal.STIPosition.RegisterForPositions()  ' let STI know we plan to consume all positions
                    RtdGlobal.bRegisteredForPositions = True
                End If
                Exit Sub    ' exit the routine to wait for the callerback
            End If

            ' NOTE: NOV2004 ADDING STUFF FOR HEADERS
            If RtdGlobal.bPositionLinkHeaders Then
                For i = 0 To RtdGlobal.cPositionLinkColumns.Count - 1
                    Worksheet.Cells(nCurrentRow, nCurrentColumn + i).Formula = RtdGlobal.cPositionLinkColumns(i + 1)
                    If RtdGlobal.cPositionLinkColumns(i + 1) <> "Symbol" And RtdGlobal.cPositionLinkColumns(i + 1) <> "Account" Then
                        Worksheet.Cells(nCurrentRow, nCurrentColumn + i).HorizontalAlignment = Excel.Constants.xlRight
                    End If
                Next
                nCurrentRow = nCurrentRow + 1
            End If

            ' SP security type issue
            For Each listPos As Collection In RtdGlobal.cPositionMap

                ' Every position for every account in the map gets a row, each written one
                ' below the last.
                For Each posData As PositionData In listPos
                    Dim strSheetSym As String = posData.strSymbol

                    ' Option positions are shown with ".O" appended, while the formula gets
                    ' the bare symbol and the instrument separately.
                    If posData.strInstrument = "O" Then
                        strSheetSym = posData.strSymbol & ".O"
                    End If

                    For j = 0 To RtdGlobal.cPositionLinkColumns.Count - 1
                        If RtdGlobal.cPositionLinkColumns(j + 1) = "Symbol" Then
                            Worksheet.Cells(nCurrentRow, nCurrentColumn + j).Formula = strSheetSym
                        ElseIf RtdGlobal.cPositionLinkColumns(j + 1) = "Account" Then
                            Worksheet.Cells(nCurrentRow, nCurrentColumn + j).Formula = posData.strAcct
                        Else
                            ' SP security type issue
                            Worksheet.Cells(nCurrentRow, nCurrentColumn + j).Formula = PositionFormula(posData.strSymbol, posData.strInstrument, posData.strAcct, RtdGlobal.cPositionLinkColumns(j + 1))
                        End If
                    Next
                    nCurrentRow = nCurrentRow + 1
                Next
            Next
        End If

        If Not RtdGlobal.bPositionLinkGetAll Then

            If RtdGlobal.strPositionLinkUseText = "Symbol & Account" Then
                '' first grab the sym and acct lists from the sheet
                Worksheet.Range(RtdGlobal.strPositionLinkCellRange).Select()

                Dim sSym As String = ExcelApp.Selection.Cells(1, 1).Text
                i = 1
                ' Each column is read downward from the top of the selection and stops at the
                ' first blank cell or at the selection's last row. A gap ends the list even if
                ' the range goes further.
                While sSym <> "" And i <= ExcelApp.Selection.Rows.Count
                    listSheetSym.Add(sSym)
                    sSym = ExcelApp.Selection.Cells(i + 1, 1).Text
                    i = i + 1
                End While

                Dim sAcct As String = ExcelApp.Selection.Cells(1, 2).Text
                i = 1
                While sAcct <> "" And i <= ExcelApp.Selection.Rows.Count
                    listSheetAcct.Add(sAcct)
                    sAcct = ExcelApp.Selection.Cells(i + 1, 2).Text
                    i = i + 1
                End While

                If RtdGlobal.bPositionLinkHeaders Then
                    For i = 0 To RtdGlobal.cPositionLinkColumns.Count - 1
                        Worksheet.Cells(nCurrentRow, nCurrentColumn + i).Formula = RtdGlobal.cPositionLinkColumns(i + 1)
                        If RtdGlobal.cPositionLinkColumns(i + 1) <> "Symbol" And RtdGlobal.cPositionLinkColumns(i + 1) <> "Account" Then
                            Worksheet.Cells(nCurrentRow, nCurrentColumn + i).HorizontalAlignment = Excel.Constants.xlRight
                        End If
                    Next
                    nCurrentRow = nCurrentRow + 1
                End If

                ' Only complete pairs are written. With 5 symbols and 3 accounts, 3 rows are
                ' made.
                nMaxCount = listSheetSym.Count
                If listSheetSym.Count > listSheetAcct.Count Then
                    nMaxCount = listSheetAcct.Count
                End If


                For i = 0 To nMaxCount - 1
                    Dim strAcct As String = listSheetAcct(i + 1)
                    Dim strSheetSym As String = listSheetSym(i + 1)
                    Dim strFormattedSym As String, strFormattedExch As String
                    RtdGlobal.GetSymAndExch(strFormattedSym, strFormattedExch, strSheetSym)
                    RtdGlobal.FormatSymAndExch(strFormattedSym, strFormattedExch)
                    ' Rows stay tied to i, so a pair whose exchange is not *, O or X leaves
                    ' its row blank rather than closing the gap.
                    If strFormattedExch = "*" Or strFormattedExch = "O" Or strFormattedExch = "X" Then
                        For j = 0 To RtdGlobal.cPositionLinkColumns.Count - 1
                            If RtdGlobal.cPositionLinkColumns(j + 1) = "Symbol" Then
                                Worksheet.Cells(nCurrentRow + i, nCurrentColumn + j).Formula = strSheetSym
                            ElseIf RtdGlobal.cPositionLinkColumns(j + 1) = "Account" Then
                                Worksheet.Cells(nCurrentRow + i, nCurrentColumn + j).Formula = strAcct
                            Else
                                ' The account is upper-cased for the formula but shown in the
                                ' Account column as typed.
                                Worksheet.Cells(nCurrentRow + i, nCurrentColumn + j).Formula = PositionFormula(strFormattedSym, strFormattedExch, UCase(strAcct), RtdGlobal.cPositionLinkColumns(j + 1))
                            End If
                        Next
                    End If
                Next

            End If

            If RtdGlobal.strPositionLinkUseText = "Symbol Only" Then

                If Not bGotAllPositions Then
                    strWaitingState = "Symbol Only"
                    If Not RtdGlobal.bRegisteredForPositions Then
                        RtdGlobal.STIPosition.RegisterForPositions()    ' let STI know we plan to consume all positions
                        RtdGlobal.bRegisteredForPositions = True
                    End If
                    Exit Sub    ' exit the routine to wait for the callerback
                End If

                '' first grab the sym and acct lists from the sheet
                Worksheet.Range(RtdGlobal.strPositionLinkCellRange).Select()
                Dim rngArea As Range
                For Each rngArea In ExcelApp.Selection
                    If rngArea.Text <> "" Then
                        Try
                            ' Using the text as the Collection key makes Add throw on a
                            ' repeat, and the Catch swallows it. Each symbol is therefore
                            ' processed once even if the sheet lists it twice.
                            listSheetSym.Add(rngArea.Text, CStr(rngArea.Text))
                        Catch ex As Exception
                            'Didn't add the item if it was a duplicate value
                        End Try
                    End If
                Next
                If RtdGlobal.bPositionLinkHeaders Then
                    For i = 0 To RtdGlobal.cPositionLinkColumns.Count - 1
                        Worksheet.Cells(nCurrentRow, nCurrentColumn + i).Formula = RtdGlobal.cPositionLinkColumns(i + 1)
                        If RtdGlobal.cPositionLinkColumns(i + 1) <> "Symbol" And RtdGlobal.cPositionLinkColumns(i + 1) <> "Account" Then
                            Worksheet.Cells(nCurrentRow, nCurrentColumn + i).HorizontalAlignment = Excel.Constants.xlRight
                        End If
                    Next
                    nCurrentRow = nCurrentRow + 1
                End If

                ' now symbol and account are not explicit in the first 2 columns, we will look one cell away in the range and match to cMap
                ' SP security type issue: append string ".O" if in cMap there are entries with strInstrument = "O" and 
                ' otherwise just search by symbol. If you did add ".O" to fetch the position then remove it as Instr to send to the alert
                ' window (since we show O in last column on the grid).
                For Each keyItem As String In listSheetSym
                    Dim strSheetSym As String = keyItem
                    ' Let us keep the Account as in sheet(aka cell). Nothing to set it with.
                    Dim strFormattedSym As String, strFormattedExch As String
                    RtdGlobal.GetSymAndExch(strFormattedSym, strFormattedExch, strSheetSym)
                    RtdGlobal.FormatSymAndExch(strFormattedSym, strFormattedExch)
                    If strFormattedExch = "*" Or strFormattedExch = "O" Or strFormattedExch = "X" Then
                        Try
                            Dim strKeySym As String = strFormattedSym
                            ' cPositionMap keys carry an instrument suffix: "*" maps to _E,
                            ' "O" to _O and "X" to _X. For example "ABC" on "*" looks up
                            ' "ABC_E".
                            If strFormattedExch = "*" Then
                                strKeySym = strFormattedSym & "_E"
                            ElseIf strFormattedExch = "O" Then
                                strKeySym = strFormattedSym & "_O"
                            ElseIf strFormattedExch = "X" Then
                                strKeySym = strFormattedSym & "_X"
                            End If


                            'Get the list of Positions for the symbol in the map and add each one to the sheet
                            'don't break after 1st one, so it puts a row for each matching position 
                            'rewritten to work with Horizontal layout 3/7/2012
                            Dim listPos As Collection
                            ' A symbol with no entry in the map throws here. The Catch skips
                            ' that symbol and moves to the next one without writing a row.
                            listPos = RtdGlobal.cPositionMap(strKeySym)
                            ' Every position in the list gets its own row, so one symbol held
                            ' in several accounts yields several rows.
                            For Each posData As PositionData In listPos
                                For j = 0 To RtdGlobal.cPositionLinkColumns.Count - 1
                                    If RtdGlobal.cPositionLinkColumns(j + 1) = "Symbol" Then
                                        Worksheet.Cells(nCurrentRow, nCurrentColumn + j).Formula = keyItem
                                    ElseIf RtdGlobal.cPositionLinkColumns(j + 1) = "Account" Then
                                        Worksheet.Cells(nCurrentRow, nCurrentColumn + j).Formula = posData.strAcct
                                    Else
                                        Worksheet.Cells(nCurrentRow, nCurrentColumn + j).Formula = PositionFormula(strFormattedSym, strFormattedExch, posData.strAcct, RtdGlobal.cPositionLinkColumns(j + 1))
                                    End If
                                Next
                                nCurrentRow = nCurrentRow + 1
                            Next
                        Catch ex As Exception
                            'Keep going if the value is missing from the Map
                        End Try
                    End If
                Next
            End If
            '' now lets say Account is specified 

            If RtdGlobal.strPositionLinkUseText = "Account Only" Then
                If Not bGotAllPositions Then
                    strWaitingState = "Account Only"
                    If Not RtdGlobal.bRegisteredForPositions Then
                        RtdGlobal.STIPosition.RegisterForPositions()    ' let STI know we plan to consume all positions
                        RtdGlobal.bRegisteredForPositions = True
                    End If
                    Exit Sub    ' exit the routine to wait for the callerback
                End If

                '' first grab the sym and acct lists from the sheet
                Worksheet.Range(RtdGlobal.strPositionLinkCellRange).Select()
                Dim rngArea As Range
                For Each rngArea In ExcelApp.Selection
                    If rngArea.Text <> "" Then
                        Try
                            ' Accounts are stored upper-cased and keyed by that text, so an
                            ' account typed twice is kept once.
                            listSheetAcct.Add(UCase(rngArea.Text), UCase(rngArea.Text))
                        Catch

                        End Try
                    End If
                Next
                If RtdGlobal.bPositionLinkHeaders Then
                    For i = 0 To RtdGlobal.cPositionLinkColumns.Count - 1
                        Worksheet.Cells(nCurrentRow, nCurrentColumn + i).Formula = RtdGlobal.cPositionLinkColumns(i + 1)
                        If RtdGlobal.cPositionLinkColumns(i + 1) <> "Symbol" And RtdGlobal.cPositionLinkColumns(i + 1) <> "Account" Then
                            Worksheet.Cells(nCurrentRow, nCurrentColumn + i).HorizontalAlignment = Excel.Constants.xlRight
                        End If
                    Next
                    nCurrentRow = nCurrentRow + 1
                End If


                ' SP security type issue
                For Each listPos As Collection In RtdGlobal.cPositionMap

                    For Each posData As PositionData In listPos
                        Dim strSheetSym As String = posData.strSymbol

                        If posData.strInstrument = "O" Then
                            strSheetSym = posData.strSymbol & ".O"
                        End If

                        Try
                            ' Item throws when the position's account is not in the sheet
                            ' list. The Catch then skips the position without advancing the
                            ' row.
                            Dim strAcct As String = CStr(listSheetAcct.Item(posData.strAcct))
                            ' SP security type issue: check if the Account is in the map first and ignore if not
                            For j = 0 To RtdGlobal.cPositionLinkColumns.Count - 1
                                If RtdGlobal.cPositionLinkColumns(j + 1) = "Symbol" Then
                                    Worksheet.Cells(nCurrentRow, nCurrentColumn + j).Formula = strSheetSym
                                ElseIf RtdGlobal.cPositionLinkColumns(j + 1) = "Account" Then
                                    Worksheet.Cells(nCurrentRow, nCurrentColumn + j).Formula = strAcct
                                Else
                                    ' SP security type issue: send instrument type to PositionFormula() via posData
                                    Worksheet.Cells(nCurrentRow, nCurrentColumn + j).Formula = PositionFormula(posData.strSymbol, posData.strInstrument, strAcct, RtdGlobal.cPositionLinkColumns(j + 1))
                                End If
                            Next
                            nCurrentRow = nCurrentRow + 1
                        Catch ex As Exception
                        End Try
                    Next
                Next

            End If

        End If

    End Sub


    Public Sub OnNewPosition(ByVal strSymbol As String, ByVal strInst As String, ByVal strAcct As String)
        Dim nCurrentRow As Integer, nCurrentColumn As Integer
        Dim i As Integer

        ' Only the first true placement setting is used. When none is set, the new position is
        ' not written at all.
        If RtdGlobal.bNewPosSettingsInsertLast Then
            ' we will insert a row on the sheet before adding our position, feel old school
            Dim rngLocalUsedRange As Range = Worksheet.UsedRange
            Dim strLocalUsedAddress As String = rngLocalUsedRange.Address
            Dim sArray() As String = Split(strLocalUsedAddress, ":")
            Dim iCount As Integer = sArray.Length
            If iCount >= 2 Then
                ' strlocalusedaddress will return something absolute like $A$3:$C$6... that second row/column is well below
                'we will use the sArray trick to turn $A$3:$C$6 into $A$6
                sArray = Split(strLocalUsedAddress, "$")
                ' Splitting "$A$3:$C$6" on "$" gives "", "A", "3:", "C", "6". Items 1 and 4
                ' then build "$A$6", which is the first used column on the last used row. A
                ' single-cell address such as "$B$2" has no ":" and is used as it stands.
                strLocalUsedAddress = "$" + sArray(1) + "$" + sArray(4)
            End If

            ' ok, now we know our range, beit full from A1 or partial
            nCurrentRow = Worksheet.Range(strLocalUsedAddress).Row + 1
            ' The target row is one below the last used row, for example row 7 for a used
            ' range of $A$3:$C$6. The column is the used range's first column.
            nCurrentColumn = Worksheet.Range(strLocalUsedAddress).Column

            ' now insert the row at the end of the worksheet, since we clicked in A1 the workaround may be to get last row to avoid shifting wrong stuff
            Dim rngUsed As Range = Worksheet.Range(strLocalUsedAddress)
            Dim rngNewRow As Range = rngUsed.EntireRow
            rngNewRow = rngNewRow.Offset(1, 0)
            ' The whole row is inserted one past the used range, so nothing inside the used
            ' range moves.
            rngNewRow.Insert(XlDirection.xlDown)

            ' now start filling in the row with our stuff
            For i = 0 To RtdGlobal.cPositionLinkColumns.Count - 1
                ' want to handle the symbol part and make it w/ ".O" appended for O's
                Dim strLocalSym As String
                ' The shown symbol gets ".O" for options, but the formula gets the bare symbol
                ' plus strInst.
                strLocalSym = strSymbol
                If strInst = "O" Then
                    strLocalSym = strSymbol & ".O"
                End If
                If RtdGlobal.cPositionLinkColumns(i + 1) = "Symbol" Then
                    Worksheet.Cells(nCurrentRow, nCurrentColumn + i).Formula = strLocalSym
                ElseIf RtdGlobal.cPositionLinkColumns(i + 1) = "Account" Then
                    Worksheet.Cells(nCurrentRow, nCurrentColumn + i).Formula = strAcct
                Else
                    Worksheet.Cells(nCurrentRow, nCurrentColumn + i).Formula = PositionFormula(strSymbol, strInst, strAcct, RtdGlobal.cPositionLinkColumns(i + 1))
                End If
            Next

        ElseIf RtdGlobal.bNewPosSettingsInsertCustom Then
            ' we will insert a row on the sheet before adding our position, so easy...

            ' next get the range to insert before, add the entire row
            Dim rngCustomRow As Range = Worksheet.Range(RtdGlobal.strNewPosSettingsCustomCell).EntireRow
            ' Inserting the entire row shifts the custom cell's row and everything under it
            ' down by one. The address then names a blank row, which gets filled next.
            rngCustomRow.Insert(XlDirection.xlDown)          ' now the row which the cell is in is free to be filled

            ' This is read after the insert. The address is text, so it resolves to the same
            ' row number as before, now blank.
            nCurrentRow = Worksheet.Range(RtdGlobal.strNewPosSettingsCustomCell).Row
            nCurrentColumn = Worksheet.Range(RtdGlobal.strNewPosSettingsCustomCell).Column

            ' now start filling in the row with our stuff
            For i = 0 To RtdGlobal.cPositionLinkColumns.Count - 1
                ' want to handle the symbol part and make it w/ ".O" appended for O's
                Dim strLocalSym As String
                strLocalSym = strSymbol
                If strInst = "O" Then
                    strLocalSym = strSymbol & ".O"
                End If
                If RtdGlobal.cPositionLinkColumns(i + 1) = "Symbol" Then
                    Worksheet.Cells(nCurrentRow, nCurrentColumn + i).Formula = strLocalSym
                ElseIf RtdGlobal.cPositionLinkColumns(i + 1) = "Account" Then
                    Worksheet.Cells(nCurrentRow, nCurrentColumn + i).Formula = strAcct
                Else
                    Worksheet.Cells(nCurrentRow, nCurrentColumn + i).Formula = PositionFormula(strSymbol, strInst, strAcct, RtdGlobal.cPositionLinkColumns(i + 1))
                End If
            Next

        ElseIf RtdGlobal.bNewPosSettingsPasteLast Then
            ' we will paste at the end of the sheet before adding our position, so easy...

            ' next get the last used address of the sheet
            Dim rngLocalUsedRange As Range = Worksheet.UsedRange
            ' Unlike the insert modes, nothing is shifted here: the row after the used range
            ' is written over directly.
            Dim strLocalUsedAddress As String = rngLocalUsedRange.Address
            Dim sArray() As String = Split(strLocalUsedAddress, ":")
            Dim iCount As Integer = sArray.Length
            If iCount >= 2 Then
                ' strlocalusedaddress will return something absolute like $A$3:$C$6... that second row/column is well below
                'we will use the sArray trick to turn $A$3:$C$6 into $A$6
                sArray = Split(strLocalUsedAddress, "$")
                ' The same split turns "$A$3:$C$6" into "$A$6", the first used column on the
                ' last used row. A single-cell used range is kept as is.
                strLocalUsedAddress = "$" + sArray(1) + "$" + sArray(4)
            End If

            ' ok, now we know our range, beit full from A1 or partial
            nCurrentRow = Worksheet.Range(strLocalUsedAddress).Row + 1
            nCurrentColumn = Worksheet.Range(strLocalUsedAddress).Column

            ' now start filling in the row with our stuff
            For i = 0 To RtdGlobal.cPositionLinkColumns.Count - 1
                ' want to handle the symbol part and make it w/ ".O" appended for O's
                Dim strLocalSym As String
                strLocalSym = strSymbol
                If strInst = "O" Then
                    strLocalSym = strSymbol & ".O"
                End If
                If RtdGlobal.cPositionLinkColumns(i + 1) = "Symbol" Then
                    Worksheet.Cells(nCurrentRow, nCurrentColumn + i).Formula = strLocalSym
                ElseIf RtdGlobal.cPositionLinkColumns(i + 1) = "Account" Then
                    Worksheet.Cells(nCurrentRow, nCurrentColumn + i).Formula = strAcct
                Else
                    Worksheet.Cells(nCurrentRow, nCurrentColumn + i).Formula = PositionFormula(strSymbol, strInst, strAcct, RtdGlobal.cPositionLinkColumns(i + 1))
                End If
            Next

        ElseIf RtdGlobal.bNewPosSettingsPasteCustom Then
            ' we will paste at the custom cell location before adding our position, so easy...

            nCurrentRow = Worksheet.Range(RtdGlobal.strNewPosSettingsCustomCell).Row
            ' Row and column come from the custom cell with no insert, so whatever is already
            ' in that row is overwritten.
            nCurrentColumn = Worksheet.Range(RtdGlobal.strNewPosSettingsCustomCell).Column

            ' now start filling in the row with our stuff
            For i = 0 To RtdGlobal.cPositionLinkColumns.Count - 1
                ' want to handle the symbol part and make it w/ ".O" appended for O's
                Dim strLocalSym As String
                strLocalSym = strSymbol
                If strInst = "O" Then
                    strLocalSym = strSymbol & ".O"
                End If
                If RtdGlobal.cPositionLinkColumns(i + 1) = "Symbol" Then
                    Worksheet.Cells(nCurrentRow, nCurrentColumn + i).Formula = strLocalSym
                ElseIf RtdGlobal.cPositionLinkColumns(i + 1) = "Account" Then
                    Worksheet.Cells(nCurrentRow, nCurrentColumn + i).Formula = strAcct
                Else
                    Worksheet.Cells(nCurrentRow, nCurrentColumn + i).Formula = PositionFormula(strSymbol, strInst, strAcct, RtdGlobal.cPositionLinkColumns(i + 1))
                End If
            Next

        End If

    End Sub

    Public Sub OnGotLastPosition()

        ' ok, if we want all and we just got a callback we will reissue the positionlink command
        If strWaitingState <> "" Then
            ' The waiting state is cleared before the re-run, so the re-run can set it again
            ' if positions are still incomplete. When it is already empty, no request is
            ' pending and the callback does nothing. The re-run is chosen by the current
            ' settings, not by the stored state text.
            strWaitingState = ""
            OnPositionLinkConnect()
        End If

    End Sub

    Public Function QuoteFormula(ByVal strFormattedSym As String, ByVal strFormattedExch As String, ByVal strType As String) As String
        ' Range.Formula takes English syntax whatever the user's regional settings, so the list
        ' separator is always "," with a space after it. The empty argument between the first two
        ' separators is RTD's server argument. ("ABC", "*", "Last Price") gives
        ' =RTD("Quote.Server", , "ABC", "*", "fLastPrice").
        Dim strListSep As String = ", "

        Return "=RTD(" & _
                """Quote.Server""" & strListSep & strListSep & _
                """" & strFormattedSym & """" & strListSep & _
                """" & strFormattedExch & """" & strListSep & _
                """" & QuoteRequested(strType) & """" & _
                ")"

    End Function

    Public Function PositionFormula(ByVal strSymbol As String, ByVal strInst As String, ByVal strAccount As String, ByVal strType As String) As String
        Dim strListSep As String = ", "

        ' A "*" instrument is sent as "E". ("ABC", "*", "ACCT1", "Pos")
        ' gives =RTD("Position.Server", , "ABC", "E", "ACCT1", "nPos").
        If strInst = "*" Then  'change * to E
            strInst = "E"
        End If

        Return "=RTD(" & _
                """Position.Server""" & strListSep & strListSep & _
                """" & strSymbol & """" & strListSep & _
                """" & strInst & """" & strListSep & _
                """" & strAccount & """" & strListSep & _
                """" & PositionRequested(strType) & """" & _
                ")"
    End Function

    ''' <summary>
    ''' Maps a column caption to the field name passed to Quote.Server. An unknown caption puts
    ''' the literal "Invalid Field" into the formula rather than raising an error.
    ''' </summary>
    Public Function QuoteRequested(ByVal strType As String) As String
        Select Case strType
            Case "Symbol"
                Return "strSymbol"
            Case "Last Price"
                Return "fLastPrice"
            Case "Bid Price"
                Return "fBidPrice"
            Case "Ask Price"
                Return "fAskPrice"
            Case "Change"
                Return "fNetChange"
            Case "%Change"
                Return "fPercentChange"
            Case "Last Size"
                Return "nLastSize"
            Case "Bid Size"
                Return "nBidSize"
            Case "Ask Size"
                Return "nAskSize"
            Case "High"
                Return "fHighPrice"
            Case "Low"
                Return "fLowPrice"
            Case "Open"
                Return "fOpenPrice"
            Case "Close"
                Return "fClosePrice"
            Case "Volume"
                Return "nCumVolume"
            Case "Avg Vol"
                Return "nAvgVolume"
            Case "Ind High"
                Return "fIndicatorHigh"
            Case "Ind Low"
                Return "fIndicatorLow"
            Case "Imbalance"
                Return "nMktImbalance"
            Case "52Wk High"
                Return "f52WeekHigh"
            Case "52Wk Low"
                Return "f52WeekLow"
            Case "EPS"
                Return "fEPS"
            Case "PE"
                Return "fPE"
            Case "ShrsOut"
                Return "nSharesOutstanding"
            Case "Mkt Cap"
                Return "fMarketCap"
            Case "Beta"
                Return "fBeta"
            Case "ExDivDate"
                Return "strExDivDate"
            Case "DivFreq"
                Return "nDivFreq"
            Case "SpCode"
                Return "nSpCode"
            Case "Cusip"
                Return "strCusip"
            Case "DivAmt"
                Return "fDivAmt"
            Case "VWAP"
                Return "fVwap"
            Case "Last Time"
                Return "strUpdateTime"
            Case Else
                Return "Invalid Field"
        End Select
    End Function

    ''' <summary>
    ''' Maps a column caption to the field name passed to Position.Server.
    ''' </summary>
    Public Function PositionRequested(ByVal strType As String) As String
        Select Case strType
            Case "Symbol"
                Return "strSymbol"
            Case "Account"
                Return "strAcct"
            Case "Qty Bot"
                Return "nQtyBot"
            Case "Qty Sld"
                Return "nQtySld"
            Case "Pos"
                Return "nPos"
            Case "$Unreal"
                Return "fUnreal"
            Case "$Real"
                Return "fReal"
            Case "Trds"
                Return "nTrds"
            Case "$Bot"
                Return "fDollarsBot"
            Case "$Sld"
                Return "fDollarsSld"
            Case "$SldLong"
                Return "fDollarsSldLong"
            Case "$SldShort"
                Return "fDollarsSldShort"
            Case "QtySldLong"
                Return "nQtySldLong"
            Case "QtySldShort"
                Return "nQtySldShort"
            Case "$Total P/L"
                Return "fDollarsTotalPL"
            Case "Opg Pos"
                Return "nOpeningPosition"
            Case "Last Price"
                Return "fLastPrice"
            Case "Close Price"
                Return "fClosePrice"
            Case "Change"
                Return "fChange"
            Case "PosAvgPrc"
                Return "fPosAvgPrc"
            Case "OPP"
                Return "fOPP"
            Case "$CurNetLiq"
                Return "fCurNetLiq"
        End Select
    End Function

    ''' <summary>
    ''' Worksheet is where every formula is written, so it follows the active workbook and
    ''' sheet.
    ''' </summary>
    Private Sub m_ExcelApp_WorkbookActivate(ByVal Wb As Microsoft.Office.Interop.Excel.Workbook) Handles m_ExcelApp.WorkbookActivate
        m_Workbook = Wb
        m_Worksheet = m_Workbook.ActiveSheet
    End Sub

    Private Sub m_ExcelApp_SheetActivate(ByVal Sheet As Object) Handles m_ExcelApp.SheetActivate
        m_Worksheet = Sheet
    End Sub

    Private Sub m_ExcelApp_SheetSelectionChange(ByVal Sh As Object, ByVal Target As Microsoft.Office.Interop.Excel.Range) Handles m_ExcelApp.SheetSelectionChange

        ' now handle the quote part
        If m_bQuoteLinkCellRangeFocus And m_strFormThatLostFocus = "formQuoteLink" Then
            ' This copies the user's sheet selection into the settings field that last had
            ' focus. The form name check stops one form's focus flag from writing into another
            ' form's field. Range fields take the whole selection address, which can span many
            ' cells.
            RtdGlobal.formQuoteLink.textboxQuoteLinkCellRange.Text = m_ExcelApp.Selection.Address
        ElseIf m_bQuoteLinkPasteCellFocus And m_strFormThatLostFocus = "formQuoteLink" Then
            ' Paste-cell and custom-cell fields take only the active cell, so they always hold
            ' a single address.
            RtdGlobal.formQuoteLink.textboxQuoteLinkPasteCell.Text = m_ExcelApp.ActiveCell.Address

            ' now handle the position part
        ElseIf m_bPositionLinkCellRangeFocus And m_strFormThatLostFocus = "formPositionLink" Then
            RtdGlobal.formPositionLink.textboxPositionLinkCellRange.Text = m_ExcelApp.Selection.Address
        ElseIf m_bPositionLinkPasteCellFocus And m_strFormThatLostFocus = "formPositionLink" Then
            RtdGlobal.formPositionLink.textboxPositionLinkPasteCell.Text = m_ExcelApp.ActiveCell.Address

            ' now handle the positionlink new position part
        ElseIf m_bNewPosSettingsCustomCellFocus And m_strFormThatLostFocus = "formNewPositionSettings" Then
            RtdGlobal.formNewPositionSettings.textboxCustomCell.Text = m_ExcelApp.ActiveCell.Address
        End If

    End Sub

    Private Sub m_ExcelApp_SheetChange(ByVal Sh As Object, ByVal Target As Microsoft.Office.Interop.Excel.Range) Handles m_ExcelApp.SheetChange
        'kluge - added to find out if sheet change was text from STI drag n' drop

        Dim dndInfo As New DragAndDropInfo
        ' SheetChange fires for every edit, including the cells this handler writes below.
        ' Only text that decodes into at least one symbol leads to any writing.
        ' Text is Null for a block of cells whose texts differ; Convert.ToString reads that as "".
        dndInfo.DecodeFixString(Convert.ToString(Target.Text))


        ' Symbols with no accounts become quote rows, and symbols with accounts become
        ' position rows. When nothing decodes, nothing is written.
        If dndInfo.m_listSymb.Count > 0 AndAlso dndInfo.m_listAcct.Count = 0 Then
            ' Row and column are taken here, before Target is reused below as the cell being
            ' written.
            Dim nCurrentRow As Integer = Target.Row
            Dim nCurrentColumn As Integer = Target.Column
            Dim i As Integer, j As Integer

            ' The header goes in the row above the dropped cell, and only when that row
            ' exists, meaning the drop is below row 1. The dropped cell itself is overwritten
            ' by the first data row.
            If RtdGlobal.bDragDropQuoteHeaders And nCurrentRow - 1 > 0 Then
                For i = 0 To RtdGlobal.cDragDropQuoteColumns.Count - 1
                    Target = Worksheet.Cells(nCurrentRow - 1, nCurrentColumn + i)
                    Target.Formula = RtdGlobal.cDragDropQuoteColumns(i + 1)
                    If RtdGlobal.cDragDropQuoteColumns(i + 1) <> "Symbol" Then
                        Target.HorizontalAlignment = Excel.Constants.xlRight
                    End If
                Next
            End If

            Dim strSheetSym As String
            For Each strSheetSym In dndInfo.m_listSymb             ' for every row we need...
                Dim strFormattedSym As String, strFormattedExch As String   ' current splitted row
                RtdGlobal.GetSymAndExch(strFormattedSym, strFormattedExch, strSheetSym)
                RtdGlobal.FormatSymAndExch(strFormattedSym, strFormattedExch)
                If strFormattedExch = "X" Then
                    strFormattedExch = "*"
                End If

                For j = 0 To RtdGlobal.cDragDropQuoteColumns.Count - 1          ' for every column placed by the user...
                    Target = Worksheet.Cells(nCurrentRow, nCurrentColumn + j)
                    If RtdGlobal.cDragDropQuoteColumns(j + 1) = "Symbol" Then
                        Target.Formula = strSheetSym
                    Else
                        Target.Formula = QuoteFormula(strFormattedSym, strFormattedExch, RtdGlobal.cDragDropQuoteColumns(j + 1))
                    End If
                    If RtdGlobal.cDragDropQuoteColumns(j + 1) = "Last Time" Or RtdGlobal.cDragDropQuoteColumns(j + 1) = "ExDivDate" Or RtdGlobal.cDragDropQuoteColumns(j + 1) = "Cusip" Then
                        Target.HorizontalAlignment = Excel.Constants.xlRight
                    End If
                Next
                nCurrentRow = nCurrentRow + 1
            Next

        ElseIf dndInfo.m_listSymb.Count > 0 AndAlso dndInfo.m_listAcct.Count > 0 Then
            ' symbol and account in row
            Dim nCurrentRow As Integer = Target.Row
            Dim nCurrentColumn As Integer = Target.Column
            Dim i As Integer, j As Integer

            ' check if headers are turned on
            If RtdGlobal.bDragDropPositionHeaders And nCurrentRow - 1 > 0 Then
                For i = 0 To RtdGlobal.cDragDropPositionColumns.Count - 1
                    Target = Worksheet.Cells(nCurrentRow - 1, nCurrentColumn + i)
                    Target.Formula = RtdGlobal.cDragDropPositionColumns(i + 1)
                    If RtdGlobal.cDragDropPositionColumns(i + 1) <> "Symbol" And RtdGlobal.cDragDropPositionColumns(i + 1) <> "Account" Then
                        Target.HorizontalAlignment = Excel.Constants.xlRight
                    End If
                Next
            End If
            '' Now handle the position part

            For i = 0 To dndInfo.m_listSymb.Count - 1
                ' we get our sym & acct pair out first
                '' Following block modified to accomodate X 
                Dim strInst As String = "E"
                Dim strSymbol As String = dndInfo.m_listSymb(i)
                Dim strPrettySym As String = strSymbol  'this one gets modified if it has opra suffix
                Dim strAcct As String = ""

                ' When fewer accounts than symbols were decoded, the remaining rows get an
                ' empty account.
                If i < dndInfo.m_listAcct.Count Then
                    strAcct = dndInfo.m_listAcct(i)
                End If

                ' A symbol ending in ".O" is sent as instrument "O" with the suffix removed,
                ' so "ABC.O" becomes "ABC" and "O". Any other symbol is sent as "E".
                If strSymbol.EndsWith(".O") Then
                    strPrettySym = Replace(strSymbol, ".O", "")
                    strInst = "O"
                End If

                '' END MODIFIED BLOCK 
                For j = 0 To RtdGlobal.cDragDropPositionColumns.Count - 1
                    Target = Worksheet.Cells(nCurrentRow, nCurrentColumn + j)
                    If RtdGlobal.cDragDropPositionColumns(j + 1) = "Symbol" Then
                        Target.Formula = strSymbol
                    ElseIf RtdGlobal.cDragDropPositionColumns(j + 1) = "Account" Then
                        Target.Formula = strAcct
                    Else
                        Target.Formula = PositionFormula(strPrettySym, strInst, strAcct, RtdGlobal.cDragDropPositionColumns(j + 1))
                    End If
                Next
                nCurrentRow = nCurrentRow + 1
            Next
        End If

    End Sub

    Public ReadOnly Property ExcelApp() As Excel.Application
        Get
            Return m_ExcelApp
        End Get
    End Property

    Public ReadOnly Property Worksheet() As Excel.Worksheet
        Get
            Return m_Worksheet
        End Get
    End Property

    Public Property strFormThatLostFocus() As String
        Get
            Return m_strFormThatLostFocus
        End Get
        Set(ByVal Value As String)
            m_strFormThatLostFocus = Value
        End Set
    End Property

    Public Property strWaitingState() As String
        Get
            Return m_strWaitingState
        End Get
        Set(ByVal Value As String)
            m_strWaitingState = Value
        End Set
    End Property

    Public Property bQuoteLinkCellRangeFocus() As Boolean
        Get
            Return m_bQuoteLinkCellRangeFocus
        End Get
        Set(ByVal Value As Boolean)
            m_bQuoteLinkCellRangeFocus = Value
        End Set
    End Property

    Public Property bQuoteLinkPasteCellFocus() As Boolean
        Get
            Return m_bQuoteLinkPasteCellFocus
        End Get
        Set(ByVal Value As Boolean)
            m_bQuoteLinkPasteCellFocus = Value
        End Set
    End Property

    Public Property bPositionLinkCellRangeFocus() As Boolean
        Get
            Return m_bPositionLinkCellRangeFocus
        End Get
        Set(ByVal Value As Boolean)
            m_bPositionLinkCellRangeFocus = Value
        End Set
    End Property

    Public Property bPositionLinkPasteCellFocus() As Boolean
        Get
            Return m_bPositionLinkPasteCellFocus
        End Get
        Set(ByVal Value As Boolean)
            m_bPositionLinkPasteCellFocus = Value
        End Set
    End Property

    Public Property bNewPosSettingsCustomCellFocus() As Boolean
        Get
            Return m_bNewPosSettingsCustomCellFocus
        End Get
        Set(ByVal Value As Boolean)
            m_bNewPosSettingsCustomCellFocus = Value
        End Set
    End Property

    ''' <summary>
    ''' This is false from construction. While it stays false, the modes that read cPositionMap
    ''' wait for a callback instead of writing.
    ''' </summary>
    Public Property bGotAllPositions() As Boolean
        Get
            Return m_bGotAllPositions
        End Get
        Set(ByVal Value As Boolean)
            m_bGotAllPositions = Value
        End Set
    End Property

    Private WithEvents m_ExcelApp As Excel.Application
    Private WithEvents m_Worksheet As Excel.Worksheet
    Private WithEvents m_Workbook As Excel.Workbook
    Private m_strFormThatLostFocus As String
    Private m_strWaitingState As String
    Private m_bQuoteLinkCellRangeFocus As Boolean
    Private m_bQuoteLinkPasteCellFocus As Boolean
    Private m_bPositionLinkCellRangeFocus As Boolean
    Private m_bPositionLinkPasteCellFocus As Boolean
    Private m_bNewPosSettingsCustomCellFocus As Boolean
    Private m_bGotAllPositions As Boolean

End Class
