''' <summary>
''' One test per job of the add-in, each through the menu, the sheet and the platform as a user and
''' the platform drive them. Each uses its own symbols, accounts and sheets, and leaves RTD on and
''' the dialogs closed.
''' </summary>
<Collection("Excel")>
Public Class JobTests
    Inherits ExcelTests

    ''' <summary>
    ''' The Host comes in through the constructor under the Excel collection, so every test in the
    ''' class shares one running application and must put back what it changes.
    ''' </summary>
    Public Sub New(host As Host)
        MyBase.New(host)
    End Sub

    <Fact>
    Public Sub LoadBuildsTheMenuUnderTheTitleDropsTheOneLeftUnderThePreviousTitleAndUnloadSavesEverySetting()
        Assert.Equal(Host.MenuState(False), h.MenuAtLoad)   ' and no "Old TaldeDex" popup

        ' Deleting the file first means every section and key read back below came from this one
        ' save, not from an earlier run.
        IO.File.Delete(Host.IniPath)
        h.Run(Sub() Host.CallGlobal("SaveINISettings"))   ' what OnDisconnection saves with
        Dim sections = Host.Ini()
        ' The section names are compared as a sequence, so both the six names and the order
        ' Host.Ini yields them must match.
        Assert.Equal({"QuoteLink", "PositionLink", "DragDropQuotes", "DragDropPositions", "NewPositionsSettings", "Title"}, sections.Keys)
        ' Key counts per section in the same order, for example 33 keys under QuoteLink and only
        ' one line under Title.
        Assert.Equal({33, 26, 33, 23, 5, 1}, sections.Values.Select(Function(keys) keys.Count))
        ' A column is saved as 1 when it is in the current cQuoteLinkColumns and as 0 otherwise;
        ' the expected line is built from the live list, so the check holds whatever columns are
        ' chosen.
        Assert.Contains("Volume=" & If(Host.Names("cQuoteLinkColumns").Contains("Volume"), 1, 0), sections("QuoteLink"))
        Assert.Contains("PositionLinkUseText=" & CStr(Host.Global("strPositionLinkUseText")), sections("PositionLink"))
        ' Title holds exactly one line, with the title the add-in runs under, saved as
        ' PreviousTitle.
        Assert.Equal({"PreviousTitle=TaldeDex"}, sections("Title"))
    End Sub

    <Fact>
    Public Sub EnableRtdAndDisableRtdToggleTheMenuAndAFailedConnectionShowsTheErrorOncePerSession()
        ' Starts from RTD on, whatever came before, so the first comparison sees the enabled menu.
        h.EnableRtd()
        Assert.Equal(Host.MenuState(True), h.Run(Function() h.MenuLines()))
        ' Disable RTD switches the menu back and also drops the platform quote object, which the
        ' next check reads as Nothing.
        h.Click("Disable RTD")
        Assert.Equal(Host.MenuState(False), h.Run(Function() h.MenuLines()))
        Assert.Null(Host.Global("STIQuote"))

        Try
            ' With the platform down, Enable RTD cannot connect, which drives the error path.
            h.Run(Sub() STIPlatform.Shutdown())
            Dim enable As CommandBarControl = h.MenuButton("Enable RTD")
            ' The first failed attempt shows exactly one message box, with this text.
            Assert.Equal({"An error has occured in the RTD component.  Please ensure that you have a valid " & vbCrLf &
                          "ActiveX connection.  Save your data and restart Excel."}, h.Boxes(Sub() enable.Execute()))
            ' A second attempt in the same session shows no box at all, and the menu stays at its
            ' disabled state.
            Assert.Empty(h.Boxes(Sub() enable.Execute()))
            Assert.Equal(Host.MenuState(False), h.Run(Function() h.MenuLines()))
        Finally
            ' The Finally restarts the platform and enables RTD again, so later tests find RTD on
            ' even when an assertion above fails.
            h.Run(Sub() STIPlatform.Start())
            h.EnableRtd()
        End Try
    End Sub

    <Fact>
    Public Sub QuoteFormulaWaitsThenShowsTheQuoteThenItsUpdatesOnTheThrottleOrAtOnceAndTheIndicatorMessages()
        ' A sheet and symbol (Q3A) of its own, so topics of other tests cannot change these cells.
        Dim ws = h.NewSheet("Quotes3")
        h.Put(ws, "A1", Host.QuoteRtd("Q3A", "*", "fLastPrice"))
        ' Until the platform sends a quote, the formula shows this placeholder text.
        Assert.Equal("Waiting...", h.Text(ws, "A1"))
        Assert.NotNull(h.MenuButton("Disable RTD"))   ' the first topic connected to the platform
        ' The close is sent with the last price so that the net change can be checked below: 10.5
        ' - 10 = 0.5.
        h.Run(Sub() STIPlatform.SetQuote("Q3A", "fLastPrice=10.5", "fClosePrice=10", "nBidSize=300"))
        Assert.Equal("10.5", h.Shows(ws, "A1", "10.5"))
        h.Put(ws, "A2", Host.QuoteRtd("Q3A", "*", "fNetChange"))
        h.Put(ws, "A3", Host.QuoteRtd("Q3A", "*", "nBidSize"))
        ' New topics for a symbol that already has a quote show at once, without another update:
        ' net change 10.5 - 10 = 0.5, and bid size 300.
        Assert.Equal({"0.5", "300"}, {h.Text(ws, "A2"), h.Text(ws, "A3")})

        ' Sends one price and reads A1 in the same call, so the text returned is what the sheet
        ' shows before any later tick.
        Dim updateAndLook = Function(price As String) h.Run(Function()
                                                                STIPlatform.SetQuote("Q3A", "fLastPrice=" & price)
                                                                Application.DoEvents()
                                                                Return ws.Range("A1").Text
                                                            End Function)
        Try
            ' A one-second throttle: Excel takes new values from the server at most once per
            ' interval.
            h.SetInterval(1000)
            Assert.Equal("10.5", updateAndLook("11"))   ' held until the timer ticks, a second after it was set
            ' Waits less than the interval, so the old price must still be on the sheet.
            Thread.Sleep(400)
            Assert.Equal("10.5", h.Text(ws, "A1"))
            Assert.Equal("11", h.Shows(ws, "A1", "11"))
            ' Once the new price is shown, net change follows it: 11 - 10 = 1.
            Assert.Equal("1", h.Text(ws, "A2"))
            ' With an interval of 0, Excel takes each update as it comes.
            h.SetInterval(0)
            Assert.Equal("12", updateAndLook("12"))     ' sent at once
        Finally
            ' Puts back the 100 ms interval that the other tests expect, the value the Settings
            ' dialog test reads first.
            h.SetInterval(100)
        End Try

        h.Put(ws, "B1", Host.QuoteRtd("Q3A", "*", "fIndicatorHigh"))
        h.Put(ws, "B2", Host.QuoteRtd("Q3A", "*", "fIndicatorLow"))
        h.Put(ws, "B3", Host.QuoteRtd("Q3A", "*", "nMktImbalance"))
        ' Indicator high and low arrive as fields of their own and show in their own cells.
        h.Run(Sub() STIPlatform.SetQuote("Q3A", "fIndicatorHigh=12.5", "fIndicatorLow=9.25"))
        Assert.Equal("12.5", h.Shows(ws, "B1", "12.5"))
        Assert.Equal("9.25", h.Shows(ws, "B2", "9.25"))
        ' The platform sends nImbalance, and the formula asks for nMktImbalance; the value still
        ' reaches B3.
        h.Run(Sub() STIPlatform.SetQuote("Q3A", "nImbalance=-4000"))
        Assert.Equal("-4000", h.Shows(ws, "B3", "-4000"))

        ' Reads afresh on each call which fields the quote under key Q3A.* is tracking.
        Dim fields = Function() Host.Quote("Q3A.*").cQuoteItems.Cast(Of QuoteItem)().Select(Function(i) i.strType).ToArray()
        Assert.Contains("nBidSize", fields())
        ' A3 was the only cell asking for nBidSize, so replacing it must take that field off the
        ' quote.
        h.Put(ws, "A3", "replaced")   ' the last cell of the topic: DisconnectData
        Assert.DoesNotContain("nBidSize", fields())

        ' Lower-case q3a is a topic of its own in Excel, yet it reaches the same quote, since both
        ' cells show the price sent for Q3A.
        h.Put(ws, "C1", Host.QuoteRtd("q3a", "*", "fLastPrice"))   ' another topic for the same field
        h.Run(Sub() STIPlatform.SetQuote("Q3A", "fLastPrice=13"))
        Assert.Equal({"13", "13"}, {h.Shows(ws, "A1", "13"), h.Shows(ws, "C1", "13")})
        ' Clearing A1 leaves C1 subscribed, so fLastPrice stays tracked and C1 keeps updating.
        h.Put(ws, "A1", "")
        h.Run(Sub() STIPlatform.SetQuote("Q3A", "fLastPrice=14"))
        Assert.Equal("14", h.Shows(ws, "C1", "14"))
        h.Put(ws, "C1", "")
        ' The field leaves the quote only when the last cell asking for it goes.
        Assert.DoesNotContain("fLastPrice", fields())

        h.ClearRtd("Quote.Server")   ' Excel terminates the server; the next formula starts another
        ' A new formula after the server is cleared must start a new server and get data again.
        h.Put(ws, "A1", Host.QuoteRtd("Q3A", "*", "fLastPrice"))
        h.Run(Sub() STIPlatform.SetQuote("Q3A", "fLastPrice=15"))
        Assert.Equal("15", h.Shows(ws, "A1", "15"))
    End Sub

    <Fact>
    Public Sub PositionFormulaShowsThePositionItsProfitFromTheQuotesAndItsUpdates()
        ' Bought 150, sold 50: position 100, 3 + 1 = 4 trades, cost -5000 and realized 25, with no
        ' quote for P4A yet.
        h.Run(Sub() STIPlatform.SetPosition("ACC4", "P4A", "E", "nSharesBot=150", "nSharesSld=50", "nTicketsBot=3",
                                             "nTicketsSld=1", "fPositionCost=-5000", "fReal=25"))
        Dim ws = h.NewSheet("Positions4")
        Dim fields = {"nPos", "nTrds", "fUnreal", "fDollarsTotalPL", "fPosAvgPrc"}
        For i As Integer = 0 To fields.Length - 1
            ' Rows 1 to 5 hold nPos, nTrds, fUnreal, fDollarsTotalPL and fPosAvgPrc, in that
            ' order.
            h.Put(ws, "A" & i + 1, Host.PositionRtd("P4A", "E", "acc4", fields(i)))   ' any case of the account
        Next
        Dim shown = Function() Enumerable.Range(1, 5).Select(Function(i) h.Text(ws, "A" & i)).ToArray()
        ' Unrealized is 100 * 0 - 5000 = -5000, the total adds the realized 25 for -4975, and the
        ' average price is 5000 / 100 = 50.
        Assert.Equal({"100", "4", "-5000", "-4975", "50"}, shown())   ' no quote yet: last price is the close, 0

        h.Run(Sub() STIPlatform.SetQuote("P4A", "fLastPrice=52", "fClosePrice=51"))
        ' Waits on the unrealized cell, the one the quote changes, before reading all five.
        h.Shows(ws, "A3", "200")
        ' The total is 200 + 25 = 225; position, trades and average price do not depend on the
        ' quote.
        Assert.Equal({"100", "4", "200", "225", "50"}, shown())   ' 100 * 52 - 5000

        h.Put(ws, "A6", Host.PositionRtd("P4A", "E", "ACC4", "nPos"))   ' another topic for the same metric
        ' Sold becomes 100 with 2 tickets: position 150 - 100 = 50 and trades 3 + 2 = 5.
        h.Run(Sub() STIPlatform.SetPosition("ACC4", "P4A", "E", "nSharesSld=100", "nTicketsSld=2"))
        h.Shows(ws, "A1", "50")
        ' Unrealized is 50 * 52 - 5000 = -2400, the total -2400 + 25 = -2375, and the average 5000
        ' / 50 = 100.
        Assert.Equal({"50", "5", "-2400", "-2375", "100"}, shown())
        Assert.Equal("50", h.Shows(ws, "A6", "50"))

        ' Positions are nested: cPositionMap is keyed by symbol and instrument (P4A_E), and each
        ' entry is keyed by account in upper case, although the formulas asked for acc4.
        Dim position = CType(CType(CType(Host.Global("cPositionMap"), Collection)("P4A_E"), Collection)("ACC4"), PositionData)
        Dim metrics = Function() position.cPositionItems.Cast(Of PositionItem)().Select(Function(i) i.strType).ToArray()
        Assert.Contains("fPosAvgPrc", metrics())
        ' A5 was the only cell for fPosAvgPrc, so replacing it takes the metric off the position.
        h.Put(ws, "A5", "replaced")
        Assert.DoesNotContain("fPosAvgPrc", metrics())

        h.ClearRtd("Position.Server")   ' Excel terminates the server; the next formula starts another
        h.Put(ws, "B1", Host.PositionRtd("P4A", "E", "ACC4", "nPos"))
        ' Bought 200 with the 100 already sold gives 100 in the new server's cell.
        h.Run(Sub() STIPlatform.SetPosition("ACC4", "P4A", "E", "nSharesBot=200"))
        Assert.Equal("100", h.Shows(ws, "B1", "100"))
    End Sub

    <Fact>
    Public Sub QuoteLinkWritesAQuoteRowPerSymbolOfTheRangeUnderTheHeadersAndKeepsTheChoices()
        ' RTD must be on for Connect to write live formulas.
        h.EnableRtd()
        Dim ws = h.NewSheet("QuoteLink5")
        h.Put(ws, "A1", "QLA")
        ' A2 stays empty, and the output below has three symbol rows in a row, so empty cells of
        ' the range are skipped rather than leaving a gap.
        h.Put(ws, "A3", "qlb.N")
        h.Put(ws, "A4", "eur/usd")
        ' The dialog takes its range box from the current selection and its paste cell from that
        ' range's top-left cell.
        h.Run(Sub() ws.Range("A1:A4").Select())
        Dim f As Form = h.OpenDialog("QuoteLink")
        Dim list = Host.Ctl(Of CheckedListBox)(f, "listboxQuoteLinkColumns"), headers = Host.Ctl(Of CheckBox)(f, "checkQuoteLinkHeaders")
        Assert.Equal({"$A$1:$A$4", "$A$1"}, h.Run(Function() {Host.Ctl(Of TextBox)(f, "textboxQuoteLinkCellRange").Text, Host.Ctl(Of TextBox)(f, "textboxQuoteLinkPasteCell").Text}))
        ' Before any change, the dialog shows the saved columns and the saved header choice.
        Assert.Equal(Host.Names("cQuoteLinkColumns"), h.Run(Function() Host.Checked(list)))
        Assert.Equal(CBool(Host.Global("bQuoteLinkHeaders")), h.Run(Function() headers.Checked))

        h.Run(Sub()
                  ' Only three columns, headers on, and output from C2.
                  Host.CheckOnly(list, "Symbol", "Last Price", "Last Time")
                  headers.Checked = True
                  Host.Ctl(Of TextBox)(f, "textboxQuoteLinkPasteCell").Text = "C2"
              End Sub)
        Dim culture = Thread.CurrentThread.CurrentCulture   ' flows into the UI thread's work, as regional settings would apply
        Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")   ' lists take ";" here
        Try
            ' Connects under a German culture, whose list separator is a semicolon; the formulas
            ' compared below must come out the same.
            h.Press(f, "buttonConnect")
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.False(h.IsOpen(f))
        ' In the formulas the symbols are upper-cased and split into symbol and exchange, while
        ' the Symbol column keeps the text as entered; the last row of the block stays empty.
        Assert.Equal({"Symbol", "Last Price", "Last Time",
                      "QLA", Host.QuoteRtd("QLA", "*", "fLastPrice"), Host.QuoteRtd("QLA", "*", "strUpdateTime"),
                      "qlb.N", Host.QuoteRtd("QLB", "N", "fLastPrice"), Host.QuoteRtd("QLB", "N", "strUpdateTime"),
                      "eur/usd", Host.QuoteRtd("EUR/USD", "*", "fLastPrice"), Host.QuoteRtd("EUR/USD", "*", "strUpdateTime"),
                      "", "", ""}, h.Formulas(ws, "C2:E6"))
        Dim right As Integer = Excel.Constants.xlRight
        ' The Symbol header keeps the value 1, while the other headers and the data cells are
        ' right-aligned.
        Assert.Equal({1, right, right, right}, h.Run(Function() {"C2", "D2", "E2", "E3"}.Select(Function(a) CInt(ws.Range(a).HorizontalAlignment)).ToArray()))

        ' Reopening shows the choices just made, so Connect stored them.
        f = h.OpenDialog("QuoteLink")
        Assert.Equal({"Symbol", "Last Price", "Last Time"}, h.Run(Function() Host.Checked(Host.Ctl(Of CheckedListBox)(f, "listboxQuoteLinkColumns"))))
        Assert.True(h.Run(Function() Host.Ctl(Of CheckBox)(f, "checkQuoteLinkHeaders").Checked))
    End Sub

    ''' <summary>
    ''' A click into a box of a dialog, then into the sheet: the box takes the picked range or cell.
    ''' Mono raises Activated and Deactivate only under a window manager, so the dialog's own
    ''' handlers are driven as Windows would drive them.
    ''' </summary>
    <Theory>
    <InlineData("QuoteLink", "textboxQuoteLinkCellRange", "B2:C4", "$B$2:$C$4")>
    <InlineData("QuoteLink", "textboxQuoteLinkPasteCell", "B2:C4", "$B$2")>
    <InlineData("PositionLink", "textboxPositionLinkCellRange", "D5:D9", "$D$5:$D$9")>
    <InlineData("PositionLink", "textboxPositionLinkPasteCell", "D5:D9", "$D$5")>
    <InlineData("NewPositionSettings", "textboxCustomCell", "E7:F8", "$E$7")>
    Public Sub PickingCellsInTheSheetWhileABoxHasTheFocusFillsTheBox(dialog As String, box As String, picked As String, expected As String)
        ' One sheet per box, named after it, so the cases do not share cells.
        Dim ws = h.NewSheet("Pick " & box)
        Dim f As Form = h.OpenDialog(dialog), field = Host.Ctl(Of TextBox)(f, box)
        h.Run(Sub()
                  ' Follows the order Windows would use: the box gains focus, the form loses
                  ' activation, and the box loses focus as the user clicks into the sheet.
                  Host.Raise(field, "OnGotFocus")
                  Host.Raise(f, "OnDeactivate")
                  Host.Raise(field, "OnLostFocus")
                  ' For a paste cell or custom cell only the top-left cell of the picked range
                  ' goes in, as the cases expect.
                  ws.Range(picked).Select()
              End Sub)
        Assert.Equal(expected, h.Run(Function() field.Text))

        h.Run(Sub()   ' back in the dialog and on to another control: picking no longer fills the box
                  ' Activating the form again before the focus moves ends the picking.
                  Host.Raise(f, "OnActivated")
                  Host.Raise(field, "OnLostFocus")
                  ws.Range("A1").Select()
              End Sub)
        ' Selecting A1 now leaves the box as it was.
        Assert.Equal(expected, h.Run(Function() field.Text))
    End Sub

    ''' <summary>Columns Symbol, Account and Pos under headers; the positions of the case's account.</summary>
    <Theory>
    <InlineData("Get all", "GA")>
    <InlineData("Symbol & Account", "SA")>
    <InlineData("Symbol Only", "SO")>
    <InlineData("Account Only", "AO")>
    Public Sub PositionLinkWritesARowPerPositionUnderTheHeaders(mode As String, tag As String)
        ' A tagged account and tagged symbols for each case, so rows written for other cases can
        ' be told apart.
        Dim account = "ACC6" & tag, stock = "PL" & tag & "S", opt = "PL" & tag & "O"
        h.Run(Sub()
                  STIPlatform.SetPosition(account, stock, "E", "nSharesBot=10")
                  STIPlatform.SetPosition(account, opt, "O", "nSharesBot=2")
              End Sub)
        Dim ws = h.NewSheet("PositionLink6" & tag)
        ' Symbols go in column A and accounts in column B, except Account Only, which puts its
        ' account in A1.
        If mode <> "Account Only" Then
            h.Put(ws, "A1", stock)
            h.Put(ws, "A2", opt & ".O")
        End If
        If mode <> "Symbol Only" Then
            h.Put(ws, If(mode = "Account Only", "A1", "B1"), account)
            If mode = "Symbol & Account" Then h.Put(ws, "B2", account)
        End If
        h.FreshPositionLoad()   ' Get all, Symbol Only and Account Only wait for the last position
        ' Fills the Position Link dialog for the mode with range A1:B2, output at D1 and Add New
        ' off, then connects.
        h.Press(h.FillPositionLink(mode, "A1:B2", "D1", False), "buttonConnect")

        Assert.Equal({"Symbol", "Account", "Pos"}, h.Formulas(ws, "D1:F1"))
        ' Reads output rows from D2 down to the first empty Symbol cell, each as its three
        ' formulas joined by | plus the position as shown.
        Dim rows = h.Run(Function() Enumerable.Range(2, 10000).TakeWhile(Function(r) ws.Range("D" & r).Formula <> "") _
            .Select(Function(r) String.Join("|", ws.Range("D" & r & ":F" & r).Cast(Of Excel.Range)().Select(Function(c) c.Formula)) & "|" & ws.Range("F" & r).Text).ToList())
        ' Get all may also list other accounts' positions, so only rows of this account are kept,
        ' sorted for a stable comparison.
        Dim ours = rows.Where(Function(r) r.Contains("|" & account & "|")).OrderBy(Function(r) r)
        ' The option keeps its .O suffix and is sent as instrument O, the stock as E; the shown
        ' positions are the 2 and 10 the platform sent.
        Assert.Equal({opt & ".O|" & account & "|" & Host.PositionRtd(opt, "O", account, "nPos") & "|2",
                      stock & "|" & account & "|" & Host.PositionRtd(stock, "E", account, "nPos") & "|10"}, ours)
        ' Every mode but Get all writes exactly this account's two positions.
        If mode <> "Get all" Then Assert.Equal(2, rows.Count)
    End Sub

    ''' <summary>
    ''' Position Server with Add New set as the case says and New Position Settings saved with the
    ''' placement; then a new position comes from the platform. The sheet holds a header row (A1:C1),
    ''' the account (H1) and "keep" at A4.
    ''' </summary>
    <Theory>
    <InlineData("radioInsertLast", "", True, 5, "A4", "IL")>
    <InlineData("radioPasteLast", "", True, 5, "A4", "PL")>
    <InlineData("radioInsertCustom", "A4", True, 4, "A5", "IC")>
    <InlineData("radioPasteCustom", "A4", True, 4, "", "PC")>
    <InlineData("radioInsertLast", "", False, 0, "A4", "NO")>
    Public Sub ANewPositionIsWrittenWhereNewPositionSettingsSayWhenAddNewIsOn(placement As String, custom As String, addNew As Boolean, row As Integer, keptAt As String, tag As String)
        Dim account = "ACC7" & tag, symbol = "NEW" & tag
        Dim ws = h.NewSheet("NewPositions7" & tag)
        h.Put(ws, "H1", account)
        ' A4 shows whether a new row is inserted, which moves keep down, or pasted, which writes
        ' over it.
        h.Put(ws, "A4", "keep")
        ' another account's position: the platform sends at least one position, the last one marked
        h.Run(Sub() STIPlatform.SetPosition("ACC7HELD", "HELD", "E", "nSharesBot=1"))
        h.FreshPositionLoad()
        ' Account Only, with the account in H1, output at A1 and Add New as the case says.
        Dim link = h.FillPositionLink("Account Only", "H1", "A1", addNew)
        h.Press(link, "buttonSettings")
        Dim settings As Form = h.Run(Function() Application.OpenForms.OfType(Of NewPositionSettings)().Single())
        ' Picks the placement button; the custom cell is empty in the Last cases.
        h.Press(settings, placement)
        h.Run(Sub() Host.Ctl(Of TextBox)(settings, "textboxCustomCell").Text = custom)
        h.Press(settings, "buttonOk")
        Assert.False(h.IsOpen(settings))
        h.Press(link, "buttonConnect")
        Try
            h.Run(Sub() STIPlatform.SetPosition(account, symbol, "E", "nSharesBot=7"))
            Assert.Equal({"Symbol", "Account", "Pos"}, h.Formulas(ws, "A1:C1"))
            ' The new symbol is found exactly once, at the expected row, or nowhere when Add New
            ' is off.
            Assert.Equal(If(row = 0, New String() {}, {"$A$" & row}), h.Find(ws, symbol))
            If row > 0 Then
                Assert.Equal({symbol, account, Host.PositionRtd(symbol, "E", account, "nPos")}, h.Formulas(ws, "A" & row & ":C" & row))
                Assert.Equal("7", h.Text(ws, "C" & row))
            End If
            ' Insert Custom at A4 pushes keep to A5 and Paste Custom writes over it; the Last
            ' cases write row 5, after row 4, the last one used, and keep stays.
            Assert.Equal(If(keptAt = "", New String() {}, {"$" & keptAt(0) & "$" & keptAt.Substring(1)}), h.Find(ws, "keep"))
        Finally
            Host.SetGlobal("bPositionLinkAddNew", False)   ' no other test's new position lands in a sheet
        End Try
    End Sub

    <Fact>
    Public Sub TextDroppedIntoACellWritesQuoteRowsForSymbolsAndPositionRowsForSymbolsWithAccounts()
        ' Quote drop columns Symbol and Last Price and position drop columns Symbol, Account and
        ' Pos, both with headers, as the dialog shows next.
        h.SetDragDrop({"Symbol", "Last Price"}, True, {"Symbol", "Account", "Pos"}, True)
        Dim f As Form = h.OpenDialog("DragDropSettings")
        Assert.Equal({"Symbol", "Last Price", "Symbol", "Account", "Pos", "True", "True"}, h.Run(Function() _
            Host.Checked(Host.Ctl(Of CheckedListBox)(f, "listboxDragDropQuoteColumns")) _
            .Concat(Host.Checked(Host.Ctl(Of CheckedListBox)(f, "listboxDragDropPositionColumns"))) _
            .Concat({CStr(Host.Ctl(Of CheckBox)(f, "checkDragDropQuoteHeaders").Checked), CStr(Host.Ctl(Of CheckBox)(f, "checkDragDropPositionHeaders").Checked)}).ToArray()))
        ' Cancel closes the dialog without applying anything.
        h.Press(f, "buttonCancel")

        Dim ws = h.NewSheet("Drop8")
        ' A drop of FIX text into C5 puts the header row one row above, at C4, then one quote row
        ' per tag-55 symbol.
        h.Put(ws, "C5", "55=DDA|55=DDB.N")
        Assert.Equal({"Symbol", "Last Price",
                      "DDA", Host.QuoteRtd("DDA", "*", "fLastPrice"),
                      "DDB.N", Host.QuoteRtd("DDB", "N", "fLastPrice")}, h.Formulas(ws, "C4:D6"))
        ' ChrW(1) is the FIX field separator; with a tag-1 account after each symbol, the drop
        ' writes position rows instead.
        h.Put(ws, "C10", "55=DDC" & ChrW(1) & "1=ACC8|55=DDD.O|1=ACC8")
        ' Headers go on row 9, one above the drop cell; DDC is sent as a stock (E) and DDD.O as an
        ' option (O).
        Assert.Equal({"Symbol", "Account", "Pos",
                      "DDC", "ACC8", Host.PositionRtd("DDC", "E", "ACC8", "nPos"),
                      "DDD.O", "ACC8", Host.PositionRtd("DDD", "O", "ACC8", "nPos")}, h.Formulas(ws, "C9:E11"))
    End Sub

    <Fact>
    Public Sub RtdSettingsShowTheIntervalAndApplyOkAndRestoreDefaultSetIt()
        Dim f As Form = h.OpenDialog("Settings"), box = Host.Ctl(Of TextBox)(f, "textboxThrottle")
        Dim interval = Function() h.Run(Function() h.App.RTD.ThrottleInterval)
        Try
            ' 100 is the interval that the other tests put back.
            Assert.Equal("100", h.Run(Function() box.Text))
            h.Run(Sub() box.Text = "250")
            ' Apply sets the interval and keeps the dialog open.
            h.Press(f, "buttonApply")
            Assert.Equal(250, interval())
            Assert.True(h.IsOpen(f))
            ' Restore Default fills in 200 and applies it at once.
            h.Press(f, "buttonDefault")
            Assert.Equal({"200", "200"}, {h.Run(Function() box.Text), CStr(interval())})
            h.Run(Sub() box.Text = "150")
            ' OK applies 150 and closes the dialog.
            h.Press(f, "buttonOK")
            Assert.Equal(150, interval())
            Assert.False(h.IsOpen(f))
        Finally
            ' Puts back 100, whatever assertion above failed.
            h.SetInterval(100)
        End Try
    End Sub

    <Fact>
    Public Sub AboutShowsTheAddInsNameAndPictureOnceUntilClosed()
        Dim about As Form = h.OpenDialog("About")
        Assert.Equal({"About IXVATO Excel RTD Add-in", "IXVATO Excel RTD Link Version 12.17", "True"}, h.Run(Function() _
            {about.Text, Host.Ctl(Of Label)(about, "Label1").Text, CStr(Host.Ctl(Of PictureBox)(about, "PictureBox1").Image IsNot Nothing)}))
        ' A second menu click while the box is open opens no second form.
        h.Click("About...")
        Assert.Equal({about}, h.Run(Function() Application.OpenForms.OfType(Of About)().ToArray()))
        h.Press(about, "buttonOK")
        Assert.False(h.IsOpen(about))
        ' After closing, the menu makes a new instance.
        Dim again As Form = h.OpenDialog("About")
        Assert.NotSame(about, again)
        h.Press(again, "buttonOK")
    End Sub

    <Fact>
    Public Sub PlatformShutdownTurnsTheMenuBackToEnableRtdAndReleasesThePlatformObjects()
        h.EnableRtd()
        ' Both objects are held before the shutdown, so their sink counts can still be read after
        ' the globals are cleared.
        Dim quote = CType(Host.Global("STIQuote"), STIObject), position = CType(Host.Global("STIPosition"), STIObject)
        ' While RTD is on, both platform objects have event sinks attached.
        Assert.NotEqual(0, quote.SinkCount(GetType(_ISTIQuoteEvents)))
        Assert.NotEqual(0, position.SinkCount(GetType(_ISTIPositionEvents)))
        Try
            h.Run(Sub() STIPlatform.Shutdown())
            Assert.Equal(Host.MenuState(False), h.Run(Function() h.MenuLines()))
            ' Shutdown clears the three platform globals and sets the enabled flag to False.
            Assert.Equal({Nothing, Nothing, Nothing, False}, {"STIQuote", "STIPosition", "STIApp", "bRTDEnabled"}.Select(Function(n) Host.Global(n)))
            ' All event sinks are detached from both objects.
            Assert.Equal({0, 0}, {quote.SinkCount(GetType(_ISTIQuoteEvents)), position.SinkCount(GetType(_ISTIPositionEvents))})
        Finally
            h.Run(Sub() STIPlatform.Start())
            h.EnableRtd()
        End Try
    End Sub

    <Fact>
    Public Sub FormulasGoToTheActiveSheetOfTheActiveWorkbook()
        ' Quote drops without headers, so a drop into B2 writes only its symbol and formula row at
        ' B2:C2.
        h.SetDragDrop({"Symbol", "Last Price"}, False, {"Symbol"}, False)
        Dim first = h.NewSheet("Active12a"), second = h.NewSheet("Active12b")
        h.Run(Sub() first.Activate())
        h.Put(first, "B2", "55=WKA")
        Dim book = h.Run(Function() h.App.Workbooks.Add())
        Dim other As Excel.Worksheet = h.Run(Function() book.ActiveSheet)
        h.Put(other, "B2", "55=WKB")
        ' Activating a sheet of the first workbook makes that workbook active again.
        h.Run(Sub() second.Activate())   ' the first workbook again, at another sheet
        h.Put(second, "B2", "55=WKC")
        ' Each drop went to the sheet it was typed into, which was the active one each time.
        Assert.Equal({Host.QuoteRtd("WKA", "*", "fLastPrice"), Host.QuoteRtd("WKC", "*", "fLastPrice"), Host.QuoteRtd("WKB", "*", "fLastPrice")},
                     {first, second, other}.Select(Function(s) h.Formula(s, "C2")))
        ' The first sheet's used range is B2:C2, so the later drops wrote nothing there.
        Assert.Equal({"$B$2", "$C$2"}, h.Run(Function() first.UsedRange.Address()).Split(":"c))
    End Sub
End Class
