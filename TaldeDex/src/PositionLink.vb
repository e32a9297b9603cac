Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Excel

''' <summary>
''' Settings dialog for the position link. It loads the stored choices into its controls, writes
''' them back to the shared variables on Connect, and starts the link from Dispose only after a
''' Connect.
''' </summary>
<ProgId("TaldeDex.PositionLink"), _
       Guid("FA0744CE-1FD0-4387-8ED0-3306133DE485")> _
Public Class PositionLink
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only buttonConnect_Click sets this flag. The designer's Dispose override calls
    ''' ExcelHandle.OnPositionLinkConnect only when it is True, so Cancel and the title-bar close
    ''' never start the link.
    ''' </summary>
    Private bCallExcelOnConnect As Boolean = False


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Initialize form components
        InitFormComponents()
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        'Close formNewPositionSettings if currently open
        If Lookup(cCurrentForms, "formNewPositionSettings", formNewPositionSettings) Then
            formNewPositionSettings.Close()
        End If

        'Remove currenttly open form entry from collection
        cCurrentForms.Remove("formPositionLink")
    End Sub

    Private Sub InitFormComponents()
        Dim z As Integer
        Dim strItem As String
        Dim strSettingItem As String
        Dim bReturn As Boolean
        Dim rangeInfo As Range

        'Loop through listboxPositionLinkColumns items and check items that are contained in cPositionLinkColumns Collection
        For z = 0 To listboxPositionLinkColumns.Items.Count - 1
            strItem = CType(listboxPositionLinkColumns.Items(z), String)
            ' An item is checked when Lookup finds its text as a key in cPositionLinkColumns.
            ' buttonConnect_Click stores the items under that same key, so the names in the
            ' designer list must not change.
            bReturn = Lookup(cPositionLinkColumns, strItem, strSettingItem)
            If bReturn = True Then
                listboxPositionLinkColumns.SetItemCheckState(z, CheckState.Checked)
            End If
        Next

        'Set textboxPositionLinkCellRange.Text to Excel's current selection's address
        rangeInfo = CType(RtdGlobal.ExcelHandle.ExcelApp.Selection, Range)
        textboxPositionLinkCellRange.Text = rangeInfo.Address(ReferenceStyle:=XlReferenceStyle.xlA1)

        'Set textboxPositionLinkPasteCell.Text to address of Excel's current active cell
        ' ActiveCell is a single cell inside the selection. With A1:B5 selected from A1, this
        ' gives "$A$1".
        textboxPositionLinkPasteCell.Text = RtdGlobal.ExcelHandle.ExcelApp.ActiveCell.Address(ReferenceStyle:=XlReferenceStyle.xlA1)

        'Set userform object's properties from stored settings
        If bPositionLinkHeaders = True Then
            checkPositionLinkHeaders.Checked = True
        End If
        If bPositionLinkAddNew = True Then
            checkPositionLinkAddNew.Checked = True
        End If

        ' The combo is a DropDownList, so its Text must be one of its items. An unknown or empty
        ' stored value falls back to "Symbol & Account".
        Select Case strPositionLinkUseText
            Case "Symbol & Account"
                comboboxPositionLinkUse.Text = comboboxPositionLinkUse.Items(0)
            Case "Symbol Only"
                comboboxPositionLinkUse.Text = comboboxPositionLinkUse.Items(1)
            Case "Account Only"
                comboboxPositionLinkUse.Text = comboboxPositionLinkUse.Items(2)
            Case Else
                comboboxPositionLinkUse.Text = comboboxPositionLinkUse.Items(0)
        End Select

        'If bPositionLinkGetAll was stored as True, set radio button accordingly
        If bPositionLinkGetAll = True Then
            radioPositionLinkGetAll.Checked = True
            radioPositionLinkGetSpecific.Checked = False
            comboboxPositionLinkUse.Enabled = False
            textboxPositionLinkCellRange.Enabled = False
        Else
            radioPositionLinkGetAll.Checked = False
            radioPositionLinkGetSpecific.Checked = True
            comboboxPositionLinkUse.Enabled = True
            textboxPositionLinkCellRange.Enabled = True
        End If
    End Sub

    Private Sub buttonSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonSelectAll.Click
        'Check all objects in listboxPositionLinkColumns
        Dim z As Integer

        'Loop through listboxPositionLinkColumns items and set SetItemCheckState to true
        For z = 0 To listboxPositionLinkColumns.Items.Count - 1
            listboxPositionLinkColumns.SetItemCheckState(z, CheckState.Checked)
        Next
    End Sub

    Private Sub buttonClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonClearAll.Click
        'Uncheck all objects in listboxPositionLinkColumns
        Dim z As Integer

        'Loop through listboxPositionLinkColumns items and set SetItemCheckState to false
        For z = 0 To listboxPositionLinkColumns.Items.Count - 1
            listboxPositionLinkColumns.SetItemCheckState(z, CheckState.Unchecked)
        Next
    End Sub

    Private Sub buttonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        Close()
    End Sub

    Private Sub radioPositionLinkGetAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioPositionLinkGetAll.Click
        radioPositionLinkGetAll.Checked = True
        radioPositionLinkGetSpecific.Checked = False
        comboboxPositionLinkUse.Enabled = False
        textboxPositionLinkCellRange.Enabled = False
    End Sub

    Private Sub radioPositionLinkGetSpecific_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioPositionLinkGetSpecific.Click
        radioPositionLinkGetAll.Checked = False
        radioPositionLinkGetSpecific.Checked = True
        comboboxPositionLinkUse.Enabled = True
        textboxPositionLinkCellRange.Enabled = True
    End Sub

    Private Sub buttonSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonSettings.Click
        'Make sure neither form is loaded twice, then show form newPositionSettings
        If Lookup(cCurrentForms, "formNewPositionSettings", formNewPositionSettings) Then
            formNewPositionSettings.Activate()
        Else
            formNewPositionSettings = New NewPositionSettings
            cCurrentForms.Add(formNewPositionSettings, "formNewPositionSettings")
            formNewPositionSettings.StartPosition = FormStartPosition.CenterScreen
            formNewPositionSettings.Show()
        End If
    End Sub

    Private Sub buttonConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonConnect.Click
        Dim i As Integer
        Dim strValue As String
        Dim rangeItem As Range
        Dim rangeTarget As Range

        'Make sure symbol/account cell range is valid
        Try
            ' Range throws on an address Excel cannot parse, and that exception is the only check
            ' made. Both addresses are checked before any stored setting changes, so bad input
            ' leaves the saved settings untouched. The cell range is checked even when "Get all"
            ' is chosen.
            rangeItem = RtdGlobal.ExcelHandle.Worksheet.Range(textboxPositionLinkCellRange.Text)
        Catch err As Exception
            MsgBox("The cell range you have entered for the location" & ControlChars.CrLf &
                "of the symbol/account information is invalid.", MsgBoxStyle.Exclamation)
            Exit Sub
        End Try

        'Make sure paste cell is valid
        Try
            rangeTarget = RtdGlobal.ExcelHandle.Worksheet.Range(textboxPositionLinkPasteCell.Text)
        Catch err As Exception
            MsgBox("The cell you have entered for the insertion point" & ControlChars.CrLf &
                "of the position data is invalid.", MsgBoxStyle.Exclamation)
            Exit Sub
        End Try

        'Initialize cPositionLinkColumns
        cPositionLinkColumns = Nothing
        cPositionLinkColumns = New Collection

        'Loop through listboxPositionLinkColumns checked items, populate cPositionLinkColumns with checked items
        For i = 0 To listboxPositionLinkColumns.CheckedItems.Count - 1
            strValue = CType(listboxPositionLinkColumns.CheckedItems(i), String)
            cPositionLinkColumns.Add(strValue, strValue)
        Next

        'Set Public variables to userform objects values
        bPositionLinkHeaders = checkPositionLinkHeaders.Checked
        bPositionLinkAddNew = checkPositionLinkAddNew.Checked
        bPositionLinkGetAll = radioPositionLinkGetAll.Checked
        strPositionLinkUseText = comboboxPositionLinkUse.Text
        strPositionLinkCellRange = textboxPositionLinkCellRange.Text
        strPositionLinkPasteCell = textboxPositionLinkPasteCell.Text

        'Set bCallExcelOnConnect to true and close userform
        bCallExcelOnConnect = True
        Close()
    End Sub

    ''' <summary>
    ''' This runs before OnClosed. Answering No keeps both forms open, and answering Yes lets
    ''' OnClosed close the settings form without saving it.
    ''' </summary>
    Private Sub PositionLink_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        Dim msgboxResponse As MsgBoxResult

        'If formNewPositionSettings is loaded, inform user that their settings will not be saved if they close userform
        If Lookup(cCurrentForms, "formNewPositionSettings", formNewPositionSettings) Then
            msgboxResponse = MsgBox("If you choose to proceed your 'New Position Settings' will not be saved." & ControlChars.CrLf &
                "To save your settings click 'Save' in the 'New Position Settings' window." & ControlChars.CrLf &
                ControlChars.CrLf & "Do you want to proceed?", MsgBoxStyle.YesNo)
            If msgboxResponse = MsgBoxResult.No Then
                e.Cancel = True
                ' The form stays open, so a Connect that led here no longer starts the link.
                bCallExcelOnConnect = False
            End If
        End If
    End Sub

    Private Sub textboxPositionLinkCellRange_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles textboxPositionLinkCellRange.GotFocus
        'Set bPositionLinkCellRangeFocus in ExcelHandle to true
        RtdGlobal.ExcelHandle.bPositionLinkCellRangeFocus = True
    End Sub

    Private Sub textboxPositionLinkCellRange_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles textboxPositionLinkCellRange.LostFocus
        'Make sure user did not select cell through userform and onto the speadsheet
        'Set bPositionLinkCellRangeFocus in ExcelHandle to false
        If RtdGlobal.ExcelHandle.strFormThatLostFocus <> "formPositionLink" Then
            RtdGlobal.ExcelHandle.bPositionLinkCellRangeFocus = False
        End If
    End Sub

    Private Sub textboxPositionLinkPasteCell_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles textboxPositionLinkPasteCell.GotFocus
        'Set bPositionLinkPasteCellFocus in ExcelHandle to true
        RtdGlobal.ExcelHandle.bPositionLinkPasteCellFocus = True
    End Sub

    Private Sub textboxPositionLinkPasteCell_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles textboxPositionLinkPasteCell.LostFocus
        'Make sure user did not select cell through userform and onto the speadsheet
        'Set bPositionLinkPasteCellFocus in ExcelHandle to false
        If RtdGlobal.ExcelHandle.strFormThatLostFocus <> "formPositionLink" Then
            RtdGlobal.ExcelHandle.bPositionLinkPasteCellFocus = False
        End If
    End Sub

    Private Sub PositionLink_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        'Set strFormThatLostFocus in ExcelHandle to an empty string
        RtdGlobal.ExcelHandle.strFormThatLostFocus = ""
    End Sub

    Private Sub PositionLink_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        'Set strFormThatLostFocus in ExcelHandle to "formPositionLink"
        RtdGlobal.ExcelHandle.strFormThatLostFocus = "formPositionLink"
    End Sub

    Private Sub PositionLink_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
End Class
