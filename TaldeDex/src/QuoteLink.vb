' Dialog for linking quote data into the active Excel worksheet: the user checks which quote
' columns to show, whether to include headers, the cell range that holds the symbols and the cell
' where the quote data is pasted. The form is filled from shared settings on creation and writes
' them back only when Connect passes validation. Focus handlers keep flags on
' RtdGlobal.ExcelHandle saying which address textbox is active, using strFormThatLostFocus to tell
' form deactivation from an ordinary focus move. Closing the form removes its entry from
' cCurrentForms.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

<GuidAttribute("D981C8D7-CEB6-418D-BF66-61558AA8D325"), _
    ProgIdAttribute("TaldeDex.QuoteLink")> _
Public Class QuoteLink

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitFormComponents()

    End Sub

    ''' <summary>
    ''' Drops this form's entry under the key "formQuoteLink" from cCurrentForms whenever the form
    ''' closes, by Cancel, Connect or the window's close box.
    ''' </summary>
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        cCurrentForms.Remove("formQuoteLink")
    End Sub

#Region "Form Initialization"

    ''' <summary>
    ''' Restores the previous choices from the shared settings and takes both addresses from Excel's
    ''' current selection and active cell, not from the saved range strings.
    ''' </summary>
    Private Sub InitFormComponents()

        Dim i As Integer, s As String, v As String

        'Check the columns that are picked
        For i = 0 To listboxQuoteLinkColumns.Items.Count - 1
            s = listboxQuoteLinkColumns.Items(i)
            ' A listbox item is checked when Lookup reports its text in cQuoteLinkColumns; items
            ' it does not report keep the state set when the form was built.
            If Lookup(cQuoteLinkColumns, s, v) Then
                listboxQuoteLinkColumns.SetItemCheckState(i, System.Windows.Forms.CheckState.Checked)
            End If
        Next

        'Check if headers are picked
        If bQuoteLinkHeaders Then checkQuoteLinkHeaders.Checked = True

        'Set the  specified range
        Dim formulaCell As Excel.Range
        ' The address is written in A1 style with absolute markers, for example "$B$2:$B$10" for a
        ' selection from B2 down to B10.
        formulaCell = RtdGlobal.ExcelHandle.ExcelApp.Selection
        textboxQuoteLinkCellRange.Text = formulaCell.Address(ReferenceStyle:=Excel.XlReferenceStyle.xlA1)

        'Set the paste in cell
        textboxQuoteLinkPasteCell.Text = RtdGlobal.ExcelHandle.ExcelApp.ActiveCell.Address(ReferenceStyle:=Excel.XlReferenceStyle.xlA1)

    End Sub

#End Region

#Region "ListBox and Form Control"

    ' Handler for the buttonSelectAll button (to check all items in the listbox)
    Private Sub buttonSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonSelectAll.Click
        Dim i As Integer
        For i = 0 To listboxQuoteLinkColumns.Items.Count - 1
            listboxQuoteLinkColumns.SetItemCheckState(i, System.Windows.Forms.CheckState.Checked)
        Next
    End Sub

    ' Handler for the buttonClearAll button (to uncheck all items in the listbox)
    Private Sub buttonClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonClearAll.Click
        Dim i As Integer
        For i = 0 To listboxQuoteLinkColumns.Items.Count - 1
            listboxQuoteLinkColumns.SetItemCheckState(i, System.Windows.Forms.CheckState.Unchecked)
        Next
    End Sub

    ' Handler for the buttonCancel button 
    Private Sub buttonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates both addresses before changing any shared setting, so an invalid entry leaves the
    ''' earlier settings untouched and keeps the form open.
    ''' </summary>
    Private Sub buttonConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonConnect.Click

        Dim i As Integer
        Dim s As String

        'Test if range is valid
        Dim r As Excel.Range
        ' Worksheet.Range raises an error for text it cannot parse as an address; the bare Catch
        ' turns any such failure into a message box and ends the handler.
        Try
            r = RtdGlobal.ExcelHandle.Worksheet.Range(textboxQuoteLinkCellRange.Text)
        Catch
            MsgBox("The cell range you have entered for the location" & vbCrLf & _
                "of the symbol information is invalid.", _
                MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
            Exit Sub
        End Try

        'Test if the paste cell is valid
        Dim p As Excel.Range
        Try
            p = RtdGlobal.ExcelHandle.Worksheet.Range(textboxQuoteLinkPasteCell.Text)
        Catch
            MsgBox("The cell you have entered for the insertion point" & vbCrLf & _
                "of the quote data is invalid.", _
                MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
            Exit Sub
        End Try

        'Plot the columns that are picked
        cQuoteLinkColumns = Nothing
        ' A fresh Collection replaces the old one, so unchecked columns do not carry over from
        ' earlier runs.
        cQuoteLinkColumns = New Collection
        For i = 0 To listboxQuoteLinkColumns.CheckedItems.Count - 1
            s = listboxQuoteLinkColumns.CheckedItems.Item(i)
            ' Each entry uses its own text as the key, which is what lets InitFormComponents find
            ' it again; Collection.Add raises an error if a key repeats.
            cQuoteLinkColumns.Add(s, s)
        Next

        'Plot if headers are picked
        bQuoteLinkHeaders = checkQuoteLinkHeaders.Checked

        'Record the specified range
        strQuoteLinkCellRange = textboxQuoteLinkCellRange.Text

        'Record the paste in cell
        strQuoteLinkPasteCell = textboxQuoteLinkPasteCell.Text

        'Call Excel to handle the connect
        bCallExcelOnConnect = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' These flags tell ExcelHandle which address box is being edited.
    ''' </summary>
    Private Sub textboxQuoteLinkCellRange_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles textboxQuoteLinkCellRange.GotFocus
        RtdGlobal.ExcelHandle.bQuoteLinkCellRangeFocus = True
    End Sub

    Private Sub textboxQuoteLinkCellRange_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles textboxQuoteLinkCellRange.LostFocus
        ' When the form has just been deactivated, for example by clicking into the worksheet,
        ' strFormThatLostFocus names this form and the flag stays set; only a focus move while it
        ' holds another value clears the flag.
        If RtdGlobal.ExcelHandle.strFormThatLostFocus <> "formQuoteLink" Then
            RtdGlobal.ExcelHandle.bQuoteLinkCellRangeFocus = False
        End If
    End Sub

    Private Sub textboxQuoteLinkPasteCell_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles textboxQuoteLinkPasteCell.GotFocus
        RtdGlobal.ExcelHandle.bQuoteLinkPasteCellFocus = True
    End Sub

    Private Sub textboxQuoteLinkPasteCell_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles textboxQuoteLinkPasteCell.LostFocus
        If RtdGlobal.ExcelHandle.strFormThatLostFocus <> "formQuoteLink" Then
            RtdGlobal.ExcelHandle.bQuoteLinkPasteCellFocus = False
        End If
    End Sub

    ''' <summary>
    ''' Deactivate and Activated together keep strFormThatLostFocus naming this form only while it
    ''' is inactive, which the LostFocus handlers above rely on.
    ''' </summary>
    Private Sub QuoteLink_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        RtdGlobal.ExcelHandle.strFormThatLostFocus = "formQuoteLink"
    End Sub

    Private Sub QuoteLink_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        RtdGlobal.ExcelHandle.strFormThatLostFocus = ""
    End Sub

    Private Sub QuoteLink_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

#End Region

    Private bCallExcelOnConnect As Boolean = False

End Class
