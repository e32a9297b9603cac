<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Every test shares the one loaded add-in (its state is the global module RtdGlobal).</summary>
<CollectionDefinition("Excel")>
Public Class ExcelCollection
    Implements ICollectionFixture(Of Host)
End Class

''' <summary>
''' Plays the hosts as the example host does: a UI thread running a Windows Forms message loop,
''' Excel's Application made on it, the add-in loaded by its ProgId and connected; every step runs
''' on that thread. Before loading, the settings file names a previous menu title and a menu is
''' left under it, as an earlier session would leave them.
''' </summary>
Public Class Host
    Implements IDisposable

    Public Const OldTitle As String = "Old TaldeDex"
    ''' <summary>
    ''' Where the add-in keeps its settings: App_Path() (the domain's BaseDirectory) followed by the
    ''' name. That is beside the dll when BaseDirectory ends in a separator, as in the example host;
    ''' in the xunit runner's domain it does not, and the file lands beside the folder.
    ''' </summary>
    Public Shared ReadOnly IniPath As String = AppDomain.CurrentDomain.BaseDirectory & "$TaldeDex.ini"
    Shared ReadOnly RtdGlobal As System.Type = GetType(Connect).Assembly.GetType("TaldeDex.RtdGlobal", True)
    Const Any As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance

    Public App As Excel.Application
    ''' <summary>The menu bar right after OnConnection, as MenuLines gives it.</summary>
    Public MenuAtLoad As String()
    Private ui As Form, addIn As IDTExtensibility2
    ''' <summary>Exceptions the add-in threw into the message loop (kept from ending it), unexpected boxes.</summary>
    Private ReadOnly uiErrors As New List(Of Exception)
    Private boxTexts As List(Of String)   ' the texts a Boxes call collects; Nothing outside one
    Private ReadOnly uiThread As Thread

    Public Sub New()
        Dim started As New ManualResetEvent(False), failure As Exception = Nothing
        uiThread = New Thread(
            Sub()
                Dim closer As System.Windows.Forms.Timer = Nothing
                Try
                    ui = New Form With {.Text = "Excel", .Width = 240, .Height = 60, .StartPosition = FormStartPosition.Manual}
                    ui.Show()   ' the UI thread's synchronization context, which the RTD engine posts to
                    closer = New System.Windows.Forms.Timer With {.Interval = 50}
                    AddHandler closer.Tick, Sub() CloseMessageBoxes()
                    closer.Start()
                    AddHandler Application.ThreadException, Sub(sender, e) uiErrors.Add(e.Exception)
                    IO.File.WriteAllText(IniPath, "[Title]" & vbCrLf & "PreviousTitle=" & OldTitle & vbCrLf)
                    App = New Excel.Application()
                    Dim old As CommandBarPopup = MenuBar().Controls.Add(MsoControlType.msoControlPopup)
                    old.Caption = OldTitle
                    old.Controls.Add().Caption = "Enable RTD"
                    Assembly.Load("TaldeDex")
                    addIn = CType(Interaction.CreateObject("TaldeDex.Connect"), IDTExtensibility2)
                    Dim custom As Array = New Object() {}
                    addIn.OnConnection(App, ext_ConnectMode.ext_cm_Startup, Nothing, custom)
                    MenuAtLoad = MenuLines()
                Catch e As Exception
                    failure = e
                End Try
                started.Set()
                If failure IsNot Nothing Then Return
                Application.Run()
                closer.Dispose()   ' here, not in a finalizer after the loop is gone
                ui.Dispose()
            End Sub)
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        started.WaitOne()
        If failure IsNot Nothing Then Throw New Exception("loading the add-in failed", failure)
        SetInterval(100)   ' the quote server's throttle, short enough for the tests to wait on
    End Sub

    ''' <summary>The session ends as Excel ends it: the add-in unloaded, the RTD servers terminated.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Run(Sub()
                Dim custom As Array = New Object() {}
                addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
                App.Quit()
                Application.ExitThread()
            End Sub)
        uiThread.Join(5000)
    End Sub

    ' ---- the UI thread ----

    Public Sub Run(work As Action)
        ui.Invoke(work)
    End Sub

    Public Function Run(Of T)(work As Func(Of T)) As T
        Return CType(ui.Invoke(work), T)
    End Function

    ''' <summary>Fails with the exceptions the add-in threw into the message loop since the last call.</summary>
    Public Sub CheckMessageLoop()
        Dim errors = Run(Function()
                             Dim all = uiErrors.ToArray()
                             uiErrors.Clear()
                             Return all
                         End Function)
        If errors.Length > 0 Then Throw New AggregateException("the add-in threw in the message loop", errors)
    End Sub

    ''' <summary>Polls the condition on the UI thread until it holds or the time is up.</summary>
    Public Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 10) As Boolean
        Dim until As Date = Date.Now.AddSeconds(seconds)
        Do
            If Run(condition) Then Return True
            Thread.Sleep(20)
        Loop While Date.Now < until
        Return False
    End Function

    ''' <summary>
    ''' Runs the work on the UI thread; returns the texts of the message boxes it opened. A WinForms
    ''' timer closes every box; one opened outside Boxes fails the test (CheckMessageLoop).
    ''' </summary>
    Public Function Boxes(work As Action) As List(Of String)
        Dim texts As New List(Of String)
        Run(Sub()
                boxTexts = texts
                Try
                    work()
                Finally
                    boxTexts = Nothing
                End Try
            End Sub)
        Return texts
    End Function

    ' Ticks on the UI thread, in the message loop and in every message box's modal loop.
    Private Sub CloseMessageBoxes()
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            Dim text = CStr(box.GetType().GetField("msgbox_text", Any).GetValue(box))
            If boxTexts IsNot Nothing Then boxTexts.Add(text) Else uiErrors.Add(New Exception("unexpected message box: " & text))
            box.Close()
        Next
    End Sub

    ' ---- the add-in's globals (module RtdGlobal is Friend) ----

    Public Shared Function [Global](name As String) As Object
        Dim p As PropertyInfo = RtdGlobal.GetProperty(name, Any)
        Return If(p IsNot Nothing, p.GetValue(Nothing), RtdGlobal.GetField(name, Any).GetValue(Nothing))
    End Function

    Public Shared Sub SetGlobal(name As String, value As Object)
        RtdGlobal.GetField(name, Any).SetValue(Nothing, value)
    End Sub

    ''' <summary>Calls a routine of RtdGlobal; ByRef arguments come back in args.</summary>
    Public Shared Function CallGlobal(name As String, ParamArray args As Object()) As Object
        Try
            Return RtdGlobal.GetMethod(name, Any).Invoke(Nothing, args)
        Catch e As TargetInvocationException
            Throw e.InnerException
        End Try
    End Function

    ''' <summary>The items of one of RtdGlobal's collections.</summary>
    Public Shared Function Names(collection As String) As String()
        Return CType([Global](collection), Collection).Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
    End Function

    Public Shared Function Quote(key As String) As QuoteData
        Return CType(CType([Global]("cQuotes"), Collection)(key), QuoteData)
    End Function

    Public ReadOnly Property Handle As ExcelHandle
        Get
            Return CType([Global]("ExcelHandle"), ExcelHandle)
        End Get
    End Property

    ''' <summary>Calls a protected On... method of a control, as Windows would raise the event.</summary>
    Public Shared Sub Raise(target As Control, method As String)
        target.GetType().GetMethod(method, Any, Nothing, {GetType(EventArgs)}, Nothing).Invoke(target, {EventArgs.Empty})
    End Sub

    ''' <summary>The settings file: each section's lines, in the file's order.</summary>
    Public Shared Function Ini() As Dictionary(Of String, List(Of String))
        Dim sections As New Dictionary(Of String, List(Of String))
        For Each line As String In IO.File.ReadAllLines(IniPath).Where(Function(l) l <> "")
            If line.StartsWith("[") Then sections.Add(line.Trim("["c, "]"c), New List(Of String)) Else sections.Last().Value.Add(line)
        Next
        Return sections
    End Function

    ' ---- the menu ----

    Public Function MenuBar() As CommandBar
        Return App.CommandBars("Worksheet Menu Bar")
    End Function

    ''' <summary>Popups as their captions, their buttons as "  caption:enabled".</summary>
    Public Function MenuLines() As String()
        Dim lines As New List(Of String)
        For Each popup As CommandBarPopup In MenuBar().Controls
            lines.Add(popup.Caption)
            For Each button As CommandBarControl In popup.Controls
                lines.Add("  " & button.Caption & ":" & button.Enabled)
            Next
        Next
        Return lines.ToArray()
    End Function

    ''' <summary>The add-in's menu as MenuLines gives it, with RTD on or off.</summary>
    Public Shared Function MenuState(rtdOn As Boolean) As String()
        Return {"TaldeDex", "  " & If(rtdOn, "Disable", "Enable") & " RTD:True", "  Quote Server...:" & rtdOn,
                "  Position Server...:" & rtdOn, "  Drag 'n Drop...:" & rtdOn, "  Settings...:True", "  About...:True"}
    End Function

    ''' <summary>The add-in's button with this caption, or Nothing.</summary>
    Public Function MenuButton(caption As String) As CommandBarControl
        Return Run(Function() MenuBar().Controls.Cast(Of CommandBarControl)().OfType(Of CommandBarPopup)() _
            .SelectMany(Function(p) p.Controls.Cast(Of CommandBarControl)()).FirstOrDefault(Function(c) c.Caption = caption))
    End Function

    Public Sub Click(caption As String)
        Dim b As CommandBarControl = MenuButton(caption)
        Assert.True(b IsNot Nothing AndAlso b.Enabled, "no enabled button " & caption)
        Run(Sub() b.Execute())
    End Sub

    ''' <summary>
    ''' Switches RTD on through the menu if it is off. The add-in keeps its "registered for MDX" and
    ''' "registered for positions" flags when it drops the platform objects (Disable RTD, shutdown),
    ''' so new objects would never be registered; they are cleared here, as a fresh
    ''' session has them, so that the tests do not depend on their order.
    ''' </summary>
    Public Sub EnableRtd()
        If MenuButton("Enable RTD") Is Nothing Then Return
        Click("Enable RTD")
        SetGlobal("bRegisteredForMDX", False)
        SetGlobal("bRegisteredForPositions", False)
    End Sub

    ''' <summary>As at the first load of all positions in a session: none received, none asked for.</summary>
    Public Sub FreshPositionLoad()
        Run(Sub()
                Handle.bGotAllPositions = False
                SetGlobal("bRegisteredForPositions", False)
            End Sub)
    End Sub

    ' ---- dialogs ----

    ''' <summary>Clicks the menu button and returns the dialog it opened.</summary>
    Public Function Open(Of T As Form)(caption As String) As T
        Click(caption)
        Return Run(Function() Application.OpenForms.OfType(Of T)().Last())
    End Function

    ''' <summary>Opens a dialog as the user does: from the menu, New Position Settings from Position Server.</summary>
    Public Function OpenDialog(name As String) As Form
        Select Case name
            Case "Settings"
                Return Open(Of Settings)("Settings...")
            Case "About"
                Return Open(Of About)("About...")
        End Select
        EnableRtd()
        Select Case name
            Case "QuoteLink"
                Return Open(Of QuoteLink)("Quote Server...")
            Case "PositionLink"
                Return Open(Of PositionLink)("Position Server...")
            Case "DragDropSettings"
                Return Open(Of DragDropSettings)("Drag 'n Drop...")
        End Select
        Press(Open(Of PositionLink)("Position Server..."), "buttonSettings")
        Return Run(Function() Application.OpenForms.OfType(Of NewPositionSettings)().Single())
    End Function

    ''' <summary>Cancels every open dialog, New Position Settings before Position Server.</summary>
    Public Sub CloseDialogs()
        For Each kind As System.Type In {GetType(NewPositionSettings), GetType(QuoteLink), GetType(PositionLink), GetType(Settings), GetType(DragDropSettings)}
            For Each f As Form In Run(Function() Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType() Is kind).ToList())
                Press(f, "buttonCancel")
            Next
        Next
    End Sub

    Public Function IsOpen(form As Form) As Boolean
        Return Run(Function() Application.OpenForms.Cast(Of Form)().Contains(form))
    End Function

    Public Shared Function Ctl(Of T As Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    Public Sub Press(form As Form, name As String)
        Run(Sub() CObj(Ctl(Of ButtonBase)(form, name)).PerformClick())   ' a button or a radio button
    End Sub

    ''' <summary>Checks exactly these items of the list.</summary>
    Public Shared Sub CheckOnly(list As CheckedListBox, ParamArray items As String())
        For i As Integer = 0 To list.Items.Count - 1
            list.SetItemChecked(i, items.Contains(CStr(list.Items(i))))
        Next
    End Sub

    Public Shared Function Checked(list As CheckedListBox) As String()
        Return list.CheckedItems.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
    End Function

    ''' <summary>The RTD Settings path: the interval typed and OK pressed.</summary>
    Public Sub SetInterval(milliseconds As Integer)
        Dim f As Form = OpenDialog("Settings")
        Run(Sub() Ctl(Of TextBox)(f, "textboxThrottle").Text = CStr(milliseconds))
        Press(f, "buttonOK")
        Assert.Equal(milliseconds, Run(Function() App.RTD.ThrottleInterval))
    End Sub

    ''' <summary>The Drag 'n Drop settings dialog filled in and OK pressed.</summary>
    Public Sub SetDragDrop(quoteColumns As String(), quoteHeaders As Boolean, positionColumns As String(), positionHeaders As Boolean)
        Dim f As Form = OpenDialog("DragDropSettings")
        Run(Sub()
                CheckOnly(Ctl(Of CheckedListBox)(f, "listboxDragDropQuoteColumns"), quoteColumns)
                Ctl(Of CheckBox)(f, "checkDragDropQuoteHeaders").Checked = quoteHeaders
                CheckOnly(Ctl(Of CheckedListBox)(f, "listboxDragDropPositionColumns"), positionColumns)
                Ctl(Of CheckBox)(f, "checkDragDropPositionHeaders").Checked = positionHeaders
            End Sub)
        Press(f, "buttonOk")
    End Sub

    ''' <summary>
    ''' The Position Server dialog filled in: columns Symbol, Account and Pos, headers on, the mode
    ''' ("Get all" or a "Use:" choice), the symbol/account range and the paste cell.
    ''' </summary>
    Public Function FillPositionLink(mode As String, range As String, paste As String, addNew As Boolean) As PositionLink
        Dim f As PositionLink = CType(OpenDialog("PositionLink"), PositionLink)
        Run(Sub()
                CheckOnly(Ctl(Of CheckedListBox)(f, "listboxPositionLinkColumns"), "Symbol", "Account", "Pos")
                Ctl(Of CheckBox)(f, "checkPositionLinkHeaders").Checked = True
                Ctl(Of CheckBox)(f, "checkPositionLinkAddNew").Checked = addNew
                If mode = "Get all" Then
                    Ctl(Of RadioButton)(f, "radioPositionLinkGetAll").PerformClick()
                Else
                    Ctl(Of RadioButton)(f, "radioPositionLinkGetSpecific").PerformClick()
                    Ctl(Of ComboBox)(f, "comboboxPositionLinkUse").SelectedItem = mode
                End If
                Ctl(Of TextBox)(f, "textboxPositionLinkCellRange").Text = range
                Ctl(Of TextBox)(f, "textboxPositionLinkPasteCell").Text = paste
            End Sub)
        Return f
    End Function

    ' ---- the sheet ----

    ''' <summary>A new sheet of the active workbook, active.</summary>
    Public Function NewSheet(name As String) As Excel.Worksheet
        Return Run(Function()
                       Dim ws As Excel.Worksheet = App.ActiveWorkbook.Worksheets.Add()
                       ws.Name = name
                       Return ws
                   End Function)
    End Function

    ''' <summary>Types into a cell (or drops text on it).</summary>
    Public Sub Put(ws As Excel.Worksheet, address As String, text As String)
        Run(Sub() ws.Range(address).Formula = text)
    End Sub

    Public Function Text(ws As Excel.Worksheet, address As String) As String
        Return Run(Function() ws.Range(address).Text)
    End Function

    Public Function Formula(ws As Excel.Worksheet, address As String) As String
        Return Run(Function() ws.Range(address).Formula)
    End Function

    ''' <summary>The formulas of a block, row by row.</summary>
    Public Function Formulas(ws As Excel.Worksheet, address As String) As String()
        Return Run(Function() ws.Range(address).Cast(Of Excel.Range)().Select(Function(c) c.Formula).ToArray())
    End Function

    ''' <summary>The addresses of the used cells holding this formula.</summary>
    Public Function Find(ws As Excel.Worksheet, content As String) As String()
        Return Run(Function() ws.UsedRange.Cast(Of Excel.Range)().Where(Function(c) c.Formula = content).Select(Function(c) c.Address()).ToArray())
    End Function

    ''' <summary>Deletes every formula of the RTD server in every workbook: Excel has no topic left for it.</summary>
    Public Sub ClearRtd(server As String)
        Run(Sub()
                For Each book As Excel.Workbook In App.Workbooks
                    For Each sheet As Excel.Worksheet In book.Worksheets
                        For Each cell As Excel.Range In sheet.UsedRange
                            If cell.Formula.Contains(server) Then cell.Formula = ""
                        Next
                    Next
                Next
            End Sub)
    End Sub

    ''' <summary>Waits until the cell shows the text; returns what it shows.</summary>
    Public Function Shows(ws As Excel.Worksheet, address As String, expected As String) As String
        WaitFor(Function() ws.Range(address).Text = expected)
        Return Text(ws, address)
    End Function

    ' ---- the formulas the add-in writes ----

    Const Sep As String = ", "   ' Range.Formula is English syntax, whatever the regional settings

    Public Shared Function QuoteRtd(symbol As String, exch As String, field As String) As String
        Return Rtd("Quote.Server", symbol, exch, field)
    End Function

    Public Shared Function PositionRtd(symbol As String, inst As String, account As String, field As String) As String
        Return Rtd("Position.Server", symbol, inst, account, field)
    End Function

    ''' <summary>=RTD("server", , "topic", ...), the server argument left empty.</summary>
    Shared Function Rtd(server As String, ParamArray topics As String()) As String
        Return "=RTD(""" & server & """" & Sep & Sep & """" & String.Join("""" & Sep & """", topics) & """)"
    End Function
End Class

''' <summary>
''' What every test class shares: the one loaded add-in, and after each test the dialogs it left
''' open cancelled and the message loop checked for exceptions and unexpected message boxes.
''' </summary>
Public MustInherit Class ExcelTests
    Implements IDisposable

    Protected ReadOnly h As Host

    Protected Sub New(host As Host)
        h = host
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        h.CloseDialogs()
        h.CheckMessageLoop()
    End Sub
End Class
