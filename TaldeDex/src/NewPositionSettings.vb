' A dialog for choosing how new positions are placed: insert or paste, either at the last position
' or at a custom cell. The constructor loads the radio buttons and the cell textbox from shared
' module-level settings. OK validates the custom cell against the Excel worksheet and then writes
' the choices back, while Cancel closes without writing anything. Focus and activation handlers
' keep flags on the shared Excel handle that record whether the custom-cell box holds focus.
Imports Microsoft.Office.Interop.Excel

Public Class NewPositionSettings
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitFormComponents()
    End Sub

    ''' <summary>
    ''' Removes this form's "formNewPositionSettings" key from the shared cCurrentForms collection
    ''' once the form has closed.
    ''' </summary>
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        cCurrentForms.Remove("formNewPositionSettings")
    End Sub

    ''' <summary>
    ''' Checks the four stored flags in order, and the first true one picks the radio. If all are
    ''' false, no radio is checked and the textbox keeps its designer state. The stored cell text is
    ''' loaded in every case.
    ''' </summary>
    Public Sub InitFormComponents()
        If bNewPosSettingsInsertLast = True Then
            radioInsertLast.Checked = True
            textboxCustomCell.Enabled = False
        ElseIf bNewPosSettingsInsertCustom = True Then
            radioInsertCustom.Checked = True
            textboxCustomCell.Enabled = True
        ElseIf bNewPosSettingsPasteLast = True Then
            radioPasteLast.Checked = True
            textboxCustomCell.Enabled = False
        ElseIf bNewPosSettingsPasteCustom = True Then
            radioPasteCustom.Checked = True
            textboxCustomCell.Enabled = True
        End If

        textboxCustomCell.Text = strNewPosSettingsCustomCell

    End Sub

    Private Sub radioInsertCustom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioInsertCustom.Click
        textboxCustomCell.Enabled = True
    End Sub

    Private Sub radioInsertLast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioInsertLast.Click
        textboxCustomCell.Enabled = False
    End Sub

    Private Sub radioPasteCustom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioPasteCustom.Click
        textboxCustomCell.Enabled = True
    End Sub

    Private Sub radioPasteLast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioPasteLast.Click
        textboxCustomCell.Enabled = False
    End Sub

    Private Sub buttonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        Me.Close()
    End Sub

    Private Sub buttonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonOk.Click
        ' Only the custom modes need a cell. Any address the worksheet's Range call rejects, e.g.
        ' "A1:" or "??", throws and is reported. The range it returns is discarded.
        If radioInsertCustom.Checked = True Or radioPasteCustom.Checked = True Then
            If textboxCustomCell.Text = "" Then
                MsgBox("You must enter a custom cell.", MsgBoxStyle.Exclamation)
                Exit Sub
            Else
                Try
                    Dim rTestRange As Microsoft.Office.Interop.Excel.Range = RtdGlobal.ExcelHandle.Worksheet.Range(textboxCustomCell.Text)
                Catch ex As Exception
                    MsgBox("The custom cell you have entered is not valid.", MsgBoxStyle.Exclamation)
                    textboxCustomCell.Focus()
                    textboxCustomCell.SelectAll()
                    Exit Sub
                End Try
            End If
        End If
        ' These lines run only after validation passes, so a rejected cell leaves every stored
        ' setting unchanged.
        bNewPosSettingsInsertLast = radioInsertLast.Checked
        bNewPosSettingsInsertCustom = radioInsertCustom.Checked
        bNewPosSettingsPasteLast = radioPasteLast.Checked
        bNewPosSettingsPasteCustom = radioPasteCustom.Checked

        ' The text is stored even when a "last" mode is chosen.
        strNewPosSettingsCustomCell = textboxCustomCell.Text
        Me.Close()
    End Sub

    Private Sub textboxCustomCell_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles textboxCustomCell.GotFocus
        RtdGlobal.ExcelHandle.bNewPosSettingsCustomCellFocus = True
    End Sub

    Private Sub textboxCustomCell_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles textboxCustomCell.LostFocus
        ' Deactivate sets this marker. When focus is lost while the marker names this form, the
        ' focus flag stays true. Activated clears the marker.
        If RtdGlobal.ExcelHandle.strFormThatLostFocus <> "formNewPositionSettings" Then
            RtdGlobal.ExcelHandle.bNewPosSettingsCustomCellFocus = False
        End If
    End Sub

    ''' <summary>
    ''' Clearing the marker means a focus change inside the active form resets the flag.
    ''' </summary>
    Private Sub NewPositionSettings_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        RtdGlobal.ExcelHandle.strFormThatLostFocus = ""
    End Sub

    Private Sub NewPositionSettings_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        RtdGlobal.ExcelHandle.strFormThatLostFocus = "formNewPositionSettings"
    End Sub

    Private Sub NewPositionSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
