''' <summary>The rules and branches the jobs rest on, related cases together.</summary>
<Collection("Excel")>
Public Class RuleTests
    Inherits ExcelTests

    ''' <summary>
    ''' The Host comes in through the constructor under the Excel collection, so these tests share
    ''' the running application with the job tests.
    ''' </summary>
    Public Sub New(host As Host)
        MyBase.New(host)
    End Sub

    <Theory>
    <InlineData("IBM.N", "IBM", "N")>
    <InlineData("MSFT", "MSFT", "*")>
    <InlineData("BRK.A.N", "BRK.A.N", "*")>   ' only one character after the first dot is an exchange
    <InlineData("$SPX.X", "$SPX.X", "*")>
    <InlineData("=ABC.N", "=ABC.N", "*")>
    <InlineData("ESZ5.N", "ESZ5.N", "*")>     ' a future stays whole
    Public Sub GetSymAndExchSplitsAOneLetterExchangeOffAStockSymbol(entered As String, symbol As String, exch As String)
        ' The entered text goes in the third slot, and the symbol and exchange come back in the
        ' first two slots of the same array.
        Dim args As Object() = {Nothing, Nothing, entered}
        Host.CallGlobal("GetSymAndExch", args)
        ' IBM.N splits into IBM and N; a symbol with more than one character after its first dot,
        ' or one with a leading $ or =, or a future, stays whole with exchange *.
        Assert.Equal({symbol, exch}, {args(0), args(1)})
    End Sub

    <Theory>
    <InlineData("ibm", "n", "IBM", "N")>
    <InlineData("brk.b", "*", "BRK.B", "*")>
    <InlineData("es3", "*", "ES3", "*")>
    <InlineData("Ibm", "*", "Ibm", "*")>            ' upper case only when every letter is lower case
    <InlineData("eur/usd", "N", "EUR/USD", "X")>    ' a currency pair always goes to exchange X
    Public Sub FormatSymAndExchUpperCasesAllLowerCaseSymbolsAndSendsCurrencyPairsToX(symbol As String, exch As String, formattedSymbol As String, formattedExch As String)
        ' Symbol and exchange go in and come back in the same array.
        Dim args As Object() = {symbol, exch}
        Host.CallGlobal("FormatSymAndExch", args)
        ' ibm becomes IBM with N upper-cased too, while Ibm is kept because it already has an
        ' upper-case letter; eur/usd also has its exchange N replaced by X.
        Assert.Equal({formattedSymbol, formattedExch}, {args(0), args(1)})
    End Sub

    <Theory>
    <InlineData("/ES", True)>
    <InlineData("ESZ5", True)>
    <InlineData("IBM", False)>
    <InlineData("ABCDEFGHIJK1", False)>   ' twelve characters or more: never a future
    Public Sub SymIsFutureForALeadingSlashOrADigitInAShortSymbol(symbol As String, future As Boolean)
        ' /ES is a future by its slash and ESZ5 by its digit; IBM has neither.
        Assert.Equal(future, Host.CallGlobal("SymIsFuture", symbol))
    End Sub

    <Theory>
    <InlineData(51.0, 50.0, 2.0, 1000, 51.0, 1.0, 2.0, 25.5, 51000.0)>
    <InlineData(0.0, 50.0, 0.0, 1000, 50.0, 0.0, 0.0, 0.0, 50000.0)>   ' no trade: the close stands in; no EPS, no P/E
    <InlineData(10.0, 0.0, 4.0, 0, 10.0, 10.0, 0.0, 2.5, 0.0)>         ' no close: no percent change
    Public Sub QuoteDataDerivesTheChangesPEAndMarketCapFromLastCloseEpsAndShares(last As Double, close As Double, eps As Double, shares As Integer,
            shownLast As Double, change As Double, percent As Double, pe As Double, cap As Double)
        ' A bare QuoteData fed one snapshot; nothing on a sheet takes part.
        Dim q As New QuoteData()
        q.OnQuoteSnap(New structSTIQuoteSnap With {.bstrSymbol = "QDATA", .bstrExch = "*", .fLastPrice = last, .fClosePrice = close, .fEps = eps, .nSharesOutstanding = shares})
        ' Case one: change 51 - 50 = 1, percent 1 / 50 = 2, P/E 51 / 2 = 25.5, cap 51 * 1000 =
        ' 51000; case two shows the close 50, so cap is 50 * 1000; case three: change 10 - 0 = 10,
        ' P/E 10 / 4 = 2.5.
        Assert.Equal({shownLast, change, percent, pe, cap}, {q.fLastPrice, q.fNetChange, q.fPercentChange, q.fPE, q.fMarketCap})
    End Sub

    <Fact>
    Public Sub QuoteUpdateWithAnEmptySymbolKeepsTheIndicatorsAndImbalanceOfTheQuotesSymbol()
        ' Global maps keyed by bare symbol, holding indicator high, indicator low and imbalance.
        Dim maps = {"cIndHighMap", "cIndLowMap", "cImbalanceMap"}.Select(Function(n) CType(Host.Global(n), Collection)).ToArray()
        Dim q As New QuoteData()
        h.Run(Sub()
                  ' The entries go in before the snapshot so that the quote picks them up.
                  maps(0).Add(12.5, "QUPD")
                  maps(1).Add(9.25, "QUPD")
                  maps(2).Add(3000.0, "QUPD")
                  q.OnQuoteSnap(New structSTIQuoteSnap With {.bstrSymbol = "QUPD", .bstrExch = "*", .fLastPrice = 10})
                  q.OnQuoteUpdate(New structSTIQuoteUpdate With {.bstrSymbol = "", .fLastPrice = 11})   ' "" is no change
                  For Each map In maps
                      ' Removed within the same call, so no other test finds these entries.
                      map.Remove("QUPD")
                  Next
              End Sub)
        ' The last price moves to 11, while the map values stay: 12.5, 9.25 and 3000.
        Assert.Equal({11.0, 12.5, 9.25, 3000.0}, {q.fLastPrice, q.fIndicatorHigh, q.fIndicatorLow, CDbl(q.nMktImbalance)})
    End Sub

    ''' <summary>The quote of the position's symbol: close 50 and the case's bid, ask and last.</summary>
    <Theory>
    <InlineData("E", 9.0, 11.0, 52.0, 100, 0, -5000.0, 10.0, 200.0, 210.0, 50.0)>    ' 100 * 52 - 5000
    <InlineData("O", 1.0, 1.2, 5.0, 2, 100, -200.0, 0.0, 20.0, 20.0, 100.0)>        ' 2 * 1.10 * 100 - 200
    <InlineData("X", 1.25, 1.35, 9.0, 1000, 1, -1300.0, 0.0, 0.0, 0.0, 1.3)>        ' 1000 * 1.30 - 1300
    <InlineData("E", 9.0, 11.0, 52.0, 0, 0, 0.0, 5.0, 0.0, 5.0, 0.0)>               ' no position, no average price
    Public Sub PositionDataValuesAtTheLastPriceButOptionsAndForexAtTheMidPrice(inst As String, bid As Double, ask As Double, last As Double,
            shares As Integer, perContract As Integer, cost As Double, real As Double, unreal As Double, total As Double, average As Double)
        ' cQuotes is keyed by symbol with .O for options and .* otherwise; the symbol carries the
        ' instrument and share count, so each case has its own key.
        Dim symbol = "PDATA" & inst & shares, key = symbol & If(inst = "O", ".O", ".*")
        Dim p As New PositionData()
        h.Run(Sub()
                  Dim q As New QuoteData()
                  q.OnQuoteSnap(New structSTIQuoteSnap With {.bstrSymbol = symbol, .bstrExch = "*", .fBidPrice = bid, .fAskPrice = ask, .fLastPrice = last, .fClosePrice = 50})
                  ' The quote stays in the global collection only for the position update, then is
                  ' removed.
                  CType(Host.Global("cQuotes"), Collection).Add(q, key)
                  p.OnPositionUpdate(New structSTIPositionUpdate With {.bstrAcct = "PDATA", .bstrSym = symbol, .bstrInstrument = inst,
                      .nSharesBot = shares, .nSharesPerContract = perContract, .fPositionCost = cost, .fReal = real})
                  CType(Host.Global("cQuotes"), Collection).Remove(key)
              End Sub)
        ' Option: mid (1.0 + 1.2) / 2 = 1.1, and 2 * 1.1 * 100 - 200 = 20; forex: mid 1.30, and
        ' 1000 * 1.3 - 1300 = 0; compared to six decimal places.
        Assert.Equal(unreal, p.fUnreal, 6)
        ' Total adds the realized amount: 200 + 10 = 210 for the stock, and 0 + 5 = 5 with no
        ' position.
        Assert.Equal(total, p.fDollarsTotalPL, 6)
        ' Average is the cost per share or contract: 5000 / 100 = 50, 200 / 2 = 100 and 1300 /
        ' 1000 = 1.3.
        Assert.Equal(average, p.fPosAvgPrc, 6)
    End Sub

    <Theory>
    <InlineData("True", True)>
    <InlineData("1", True)>
    <InlineData("true", False)>
    Public Sub ToBoolTakesOnlyTrueAndOne(value As String, result As Boolean)
        ' The comparison is case-sensitive, so lower-case true gives False.
        Assert.Equal(result, Host.CallGlobal("ToBool", value))
    End Sub

    <Fact>
    Public Sub SettingsAreSavedAndReadBackAndAMissingFileIsCreatedAndReadAsTheDefaults()
        Dim lists = {"cQuoteLinkColumns", "cPositionLinkColumns", "cDragDropQuoteColumns", "cDragDropPositionColumns"}
        Dim values = {"bQuoteLinkHeaders", "bPositionLinkHeaders", "bPositionLinkGetAll", "bPositionLinkAddNew", "bDragDropQuoteHeaders", "bDragDropPositionHeaders",
                      "bNewPosSettingsInsertLast", "bNewPosSettingsPasteLast", "bNewPosSettingsInsertCustom", "bNewPosSettingsPasteCustom",
                      "strPositionLinkUseText", "strNewPosSettingsCustomCell"}
        ' Chosen differs from the defaults in most slots, so reading it back shows each value was
        ' stored.
        Dim chosen As Object() = {"Symbol,Bid Price,VWAP", "Account,$CurNetLiq", "%Change", "",
                                  True, False, False, True, True, False, False, False, False, True, "Account Only", "$B$7"}
        Dim defaults As Object() = {"", "", "", "", False, False, True, False, False, False, True, False, False, False, "Symbol & Account", ""}
        ' Column lists come out as comma-joined names, then each global value, in one array that
        ' compares slot by slot with chosen.
        Dim state = Function() lists.Select(Function(n) CObj(String.Join(",", Host.Names(n)))).Concat(values.Select(Function(n) Host.Global(n))).ToArray()
        Dim setState = Sub(all As Object())
                           For i As Integer = 0 To lists.Length - 1
                               Dim c As New Collection
                               ' Each list is rebuilt as a Collection keyed by the item itself; an
                               ' empty string gives an empty collection.
                               For Each item As String In CStr(all(i)).Split({","c}, StringSplitOptions.RemoveEmptyEntries)
                                   c.Add(item, item)
                               Next
                               Host.SetGlobal(lists(i), c)
                           Next
                           For i As Integer = 0 To values.Length - 1
                               Host.SetGlobal(values(i), all(lists.Length + i))
                           Next
                       End Sub
        ' Taken first, so the Finally can put back and save the settings that were in force.
        Dim before = state()
        Try
            h.Run(Sub()
                      setState(chosen)
                      Host.CallGlobal("SaveINISettings")
                      ' Everything is blanked, so the load must supply every value.
                      setState({"", "", "", "", False, False, False, False, False, False, False, False, False, False, "", ""})
                      Host.CallGlobal("LoadINISettings")
                  End Sub)
            Assert.Equal(chosen, state())
            Dim ini = Host.Ini()
            ' Columns are saved as 1 or 0: Last Price is not in the chosen list, so it is saved as
            ' 0.
            Assert.Equal({"Symbol=1", "Last Price=0", "Bid Price=1", "VWAP=1", "QuoteLinkHeaders=True"}, ini("QuoteLink").Where(Function(l) {"Symbol=", "Last Price=", "Bid Price=", "VWAP=", "QuoteLinkHeaders="}.Any(Function(k) l.StartsWith(k))))
            Assert.Contains("PositionLinkGetAll=False", ini("PositionLink"))
            Assert.Contains("NewPositionSettingsCustomCell=$B$7", ini("NewPositionsSettings"))

            h.Run(Sub()
                      ' With no file, loading creates one and gives the defaults: Get All and
                      ' Insert Last on, Symbol & Account, empty column lists.
                      IO.File.Delete(Host.IniPath)
                      setState({"", "", "", "", False, False, False, False, False, False, False, False, False, False, "", ""})
                      Host.CallGlobal("LoadINISettings")
                  End Sub)
            Assert.True(IO.File.Exists(Host.IniPath))
            Assert.Equal(defaults, state())
        Finally
            ' Puts the earlier settings back and saves them, whatever failed above.
            h.Run(Sub()
                      setState(before)
                      Host.CallGlobal("SaveINISettings")
                  End Sub)
        End Try
    End Sub

    <Theory>
    <InlineData("IBM", "N", "%Change", "fPercentChange")>
    <InlineData("IBM", "*", "Bogus", "Invalid Field")>
    Public Sub QuoteFormulaAsksTheQuoteServerForTheSymbolExchangeAndTheColumnsField(symbol As String, exch As String, column As String, field As String)
        ' %Change maps to fPercentChange, and an unknown column yields the field text Invalid
        ' Field.
        Assert.Equal(Host.QuoteRtd(symbol, exch, field), h.Handle.QuoteFormula(symbol, exch, column))
    End Sub

    <Theory>
    <InlineData("ABC", "*", "acct1", "Pos", "E", "nPos")>   ' a stock is instrument E
    <InlineData("ABC", "O", "ACCT1", "$Total P/L", "O", "fDollarsTotalPL")>
    Public Sub PositionFormulaAsksThePositionServerForTheSymbolInstrumentAccountAndTheColumnsField(symbol As String, inst As String, account As String,
            column As String, sentInst As String, field As String)
        ' Exchange * is sent as instrument E, and the account goes through in the case given.
        Assert.Equal(Host.PositionRtd(symbol, sentInst, account, field), h.Handle.PositionFormula(symbol, inst, account, column))
    End Sub

    <Theory>
    <InlineData("55=IBM|55=MSFT", "IBM MSFT", "")>
    <InlineData("55=IBM^1=ACC1|55=X.O|1=ACC2", "IBM X.O", "ACC1 ACC2")>   ' ^ stands for SOH
    <InlineData("35=D|55=ibm|44=10.5", "ibm", "")>
    <InlineData("55=|1=|=IBM|IBM", "", "")>
    Public Sub DragAndDropInfoReadsTag55AsSymbolsAndTag1AsAccounts(text As String, symbols As String, accounts As String)
        ' Tag 55 values are symbols and tag 1 values are accounts, split on | or SOH; other tags,
        ' empty values and untagged items add nothing, and symbols keep their case.
        Dim info As New DragAndDropInfo()
        info.DecodeFixString(text.Replace("^", ChrW(1)))
        Assert.Equal(symbols.Split({" "c}, StringSplitOptions.RemoveEmptyEntries), info.m_listSymb)
        Assert.Equal(accounts.Split({" "c}, StringSplitOptions.RemoveEmptyEntries), info.m_listAcct)
    End Sub

    <Theory>
    <InlineData("Settings", "", "textboxThrottle", "abc", "buttonOK", "You must enter a valid number for the RTD Throttle Interval.")>
    <InlineData("Settings", "", "textboxThrottle", "9e99", "buttonApply", "You must enter a valid number for the RTD Throttle Interval.")>   ' fits the box, not an Integer
    <InlineData("Settings", "", "textboxThrottle", "-5", "buttonApply", "You must enter a non-negative number for the RTD Throttle Interval.")>
    <InlineData("QuoteLink", "", "textboxQuoteLinkCellRange", "A1:", "buttonConnect", "The cell range you have entered for the location" & vbCrLf & "of the symbol information is invalid.")>
    <InlineData("QuoteLink", "", "textboxQuoteLinkPasteCell", "C0", "buttonConnect", "The cell you have entered for the insertion point" & vbCrLf & "of the quote data is invalid.")>
    <InlineData("PositionLink", "", "textboxPositionLinkCellRange", "1A", "buttonConnect", "The cell range you have entered for the location" & vbCrLf & "of the symbol/account information is invalid.")>
    <InlineData("PositionLink", "", "textboxPositionLinkPasteCell", "", "buttonConnect", "The cell you have entered for the insertion point" & vbCrLf & "of the position data is invalid.")>
    <InlineData("NewPositionSettings", "radioInsertCustom", "textboxCustomCell", "", "buttonOk", "You must enter a custom cell.")>
    <InlineData("NewPositionSettings", "radioPasteCustom", "textboxCustomCell", "Z", "buttonOk", "The custom cell you have entered is not valid.")>
    Public Sub BadInputIsAnsweredWithAMessageAndKeepsTheDialogOpen(dialog As String, choice As String, box As String, text As String, button As String, message As String)
        Dim interval = h.Run(Function() h.App.RTD.ThrottleInterval)
        Dim f As Form = h.OpenDialog(dialog)
        If choice <> "" Then h.Press(f, choice)
        h.Run(Sub() Host.Ctl(Of TextBox)(f, box).Text = text)
        ' Exactly one message box, with this text.
        Assert.Equal({message}, h.Boxes(Sub() CObj(Host.Ctl(Of ButtonBase)(f, button)).PerformClick()))
        Assert.True(h.IsOpen(f))
        ' The throttle interval is unchanged, even in the Apply cases.
        Assert.Equal(interval, h.Run(Function() h.App.RTD.ThrottleInterval))   ' nothing applied
    End Sub

    <Fact>
    Public Sub QuoteServerRefreshDataGivesEachChangedTopicOnceWithItsLatestValueThenNothing()
        Dim ws = h.NewSheet("Refresh")
        h.Put(ws, "A1", Host.QuoteRtd("RD1", "*", "fLastPrice"))
        h.Put(ws, "A2", Host.QuoteRtd("RD1", "*", "fBidPrice"))
        h.Run(Sub() STIPlatform.SetQuote("RD1", "fLastPrice=1", "fBidPrice=2"))
        Assert.Equal({"1", "2"}, {h.Shows(ws, "A1", "1"), h.Shows(ws, "A2", "2")})
        Dim topic = Function(field As String) Host.Quote("RD1.*").cQuoteItems.Cast(Of QuoteItem)().Single(Function(i) i.strType = field).nTopicID
        Dim last = topic("fLastPrice"), bid = topic("fBidPrice")
        Dim refreshed = h.Run(Function()   ' in one go, before Excel's own refresh
                                  STIPlatform.SetQuote("RD1", "fLastPrice=3")
                                  STIPlatform.SetQuote("RD1", "fLastPrice=4", "fBidPrice=5")
                                  Dim server = CType(Host.Global("QuoteServer"), QuoteServer)
                                  Dim n1, n2 As Integer
                                  ' The first call returns the changed topics, and the second,
                                  ' right after it, finds none.
                                  Dim first = server.RefreshData(n1), second = server.RefreshData(n2)
                                  ' Row 0 of the array holds topic IDs and row 1 their values, one
                                  ' column per topic.
                                  Return Enumerable.Range(0, first.GetLength(1)).Select(Function(i) first.GetValue(0, i) & "=" & first.GetValue(1, i)) _
                                      .Concat({"count " & n1, "then " & n2 & " " & second.GetLength(1)}).ToArray()
                              End Function)
        ' fLastPrice changed twice but comes back once, with 4; two topics in all, then zero
        ' topics and an empty array.
        Assert.Equal({last & "=4", bid & "=5", "count 2", "then 0 0"}, refreshed)
    End Sub
End Class
