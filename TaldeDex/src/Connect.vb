Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports Extensibility
Imports BraveNex

''' <summary>
''' The COM add-in class Excel loads. It creates ExcelHandle, loads the settings and builds the
''' menu whose captions ExcelHandle looks up; the menu's buttons switch RTD on and off and open
''' the dialogs. Unloading saves the settings and removes the menu.
''' </summary>
<GuidAttribute("25E38F23-D917-4395-8119-2F2D6C70D807"), ProgIdAttribute("TaldeDex.Connect")> _
Public Class Connect
    Implements IDTExtensibility2

    Private WithEvents buttonEnable As CommandBarButton
    Private WithEvents buttonQuoteLink As CommandBarButton
    Private WithEvents buttonPositionLink As CommandBarButton
    Private WithEvents buttonDragDrop As CommandBarButton
    Private WithEvents buttonSettings As CommandBarButton
    Private WithEvents buttonAbout As CommandBarButton

    Public Sub OnConnection(ByVal Application As Object, ByVal ConnectMode As ext_ConnectMode, ByVal AddInInst As Object, ByRef custom As System.Array) Implements IDTExtensibility2.OnConnection
        RtdGlobal.ExcelHandle = New ExcelHandle(Application)
        LoadINISettings()
        strCurMenuTitle = GetRegistryKeyName("TaldeDex")

        Dim menuBar As CommandBar = RtdGlobal.ExcelHandle.ExcelApp.CommandBars("Worksheet Menu Bar")
        ' A menu left under the previous title is removed; looking up one that isn't there throws.
        Try
            menuBar.Controls(strPrevMenuTitle).Delete()
        Catch
        End Try

        Dim popup As CommandBarPopup = menuBar.Controls.Add(Type:=MsoControlType.msoControlPopup, Temporary:=True)
        popup.Caption = strCurMenuTitle
        ' The server and drag buttons start disabled, as ExcelHandle.OnSTIShutdown leaves them.
        buttonEnable = AddButton(popup, "Enable RTD", True)
        buttonQuoteLink = AddButton(popup, "Quote Server...", False)
        buttonPositionLink = AddButton(popup, "Position Server...", False)
        buttonDragDrop = AddButton(popup, "Drag 'n Drop...", False)
        buttonSettings = AddButton(popup, "Settings...", True)
        buttonAbout = AddButton(popup, "About...", True)
    End Sub

    Public Sub OnDisconnection(ByVal RemoveMode As ext_DisconnectMode, ByRef custom As System.Array) Implements IDTExtensibility2.OnDisconnection
        SaveINISettings()
        RtdGlobal.ExcelHandle.ExcelApp.CommandBars("Worksheet Menu Bar").Controls(strCurMenuTitle).Delete()
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements IDTExtensibility2.OnAddInsUpdate
    End Sub

    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements IDTExtensibility2.OnStartupComplete
    End Sub

    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements IDTExtensibility2.OnBeginShutdown
    End Sub

    Private Function AddButton(ByVal popup As CommandBarPopup, ByVal strCaption As String, ByVal bEnabled As Boolean) As CommandBarButton
        Dim button As CommandBarButton = popup.Controls.Add(Type:=MsoControlType.msoControlButton, Temporary:=True)
        button.Caption = strCaption
        button.Enabled = bEnabled
        Return button
    End Function

    ''' <summary>
    ''' The toggle's caption tells which way it goes: "Enable RTD" connects to the platform as
    ''' QuoteServer.ConnectData does, "Disable RTD" lets go of it as the platform's shutdown does.
    ''' </summary>
    Private Sub buttonEnable_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles buttonEnable.Click
        If Ctrl.Caption = "Enable RTD" Then
            Try
                STIApp = New STIAppClass
                STIPosition = New STIPositionClass
                STIQuote = New STIQuoteClass
            Catch ex As COMException
                OnConnectionError()
                Exit Sub
            End Try
            bRTDEnabled = True
            STIApp.SetModeXML(True)
            RtdGlobal.ExcelHandle.OnAutoEnable()
        Else
            RtdGlobal.ExcelHandle.OnSTIShutdown()
            STIQuote = Nothing
            STIPosition = Nothing
            STIApp = Nothing
            bRTDEnabled = False
        End If
    End Sub

    Private Sub buttonQuoteLink_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles buttonQuoteLink.Click
        ShowForm(formQuoteLink, "formQuoteLink")
    End Sub

    Private Sub buttonPositionLink_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles buttonPositionLink.Click
        ShowForm(formPositionLink, "formPositionLink")
    End Sub

    Private Sub buttonDragDrop_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles buttonDragDrop.Click
        ShowForm(formDragDropSettings, "formDragDropSettings")
    End Sub

    Private Sub buttonSettings_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles buttonSettings.Click
        ShowForm(formSettings, "formSettings")
    End Sub

    Private Sub buttonAbout_Click(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles buttonAbout.Click
        ShowForm(formAbout, "formAbout")
    End Sub

    ''' <summary>
    ''' Shows the form kept in its RtdGlobal variable and listed in cCurrentForms under the key its
    ''' OnClosed removes, or activates the one already open rather than opening a second.
    ''' </summary>
    Private Sub ShowForm(Of T As {Form, New})(ByRef form As T, ByVal strKey As String)
        If Lookup(cCurrentForms, strKey, form) Then
            form.Activate()
        Else
            form = New T
            cCurrentForms.Add(form, strKey)
            form.StartPosition = FormStartPosition.CenterScreen
            form.Show()
        End If
    End Sub
End Class
