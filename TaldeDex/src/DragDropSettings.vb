' Lets the user choose which quote columns and position columns are included in drag and drop, and
' whether each includes a header row, with shared globals holding the settings. The constructor
' calls InitFormComponents after InitializeComponent, so the designer-built check lists already
' hold their items when the current collections are read into check states. OK rebuilds both
' collections from the checked items and copies the two header flags back. Cancel closes without
' touching any global, so edits are discarded. Closing removes the form's entry from
' cCurrentForms, and activation changes record in RtdGlobal.ExcelHandle whether this form has just
' lost focus.
Imports System.Runtime.InteropServices
<Guid("6346D549-FCAF-46D7-954E-B61B599DA082"), ProgId("TaldeDex.DragDropSettings")> _
Public Class DragDropSettings
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitFormComponents()
    End Sub

#End Region

    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        cCurrentForms.Remove("formDragDropSettings")
    End Sub

    Public Sub InitFormComponents()
        Dim i As Integer
        Dim strDragDropQuoteItemTemp As String
        Dim strDragDropQuoteValueTemp As String
        Dim strDragDropPositionItemTemp As String
        Dim strDragDropPositionValueTemp As String

        ' Items that Lookup reports as present in cDragDropQuoteColumns are checked. The rest keep
        ' their designer state, so a column absent from the collection is not actively unchecked
        ' here.
        For i = 0 To listboxDragDropQuoteColumns.Items.Count - 1
            strDragDropQuoteItemTemp = listboxDragDropQuoteColumns.Items(i)
            If Lookup(cDragDropQuoteColumns, strDragDropQuoteItemTemp, strDragDropQuoteValueTemp) Then
                listboxDragDropQuoteColumns.SetItemCheckState(i, CheckState.Checked)
            End If
        Next

        For i = 0 To listboxDragDropPositionColumns.Items.Count - 1
            strDragDropPositionItemTemp = listboxDragDropPositionColumns.Items(i)
            If Lookup(cDragDropPositionColumns, strDragDropPositionItemTemp, strDragDropPositionValueTemp) Then
                listboxDragDropPositionColumns.SetItemCheckState(i, CheckState.Checked)
            End If
        Next

        ' The header boxes are only ever switched on here, never cleared, so their unchecked state
        ' comes from the designer.
        If bDragDropQuoteHeaders = True Then
            checkDragDropQuoteHeaders.Checked = True
        End If

        If bDragDropPositionHeaders = True Then
            checkDragDropPositionHeaders.Checked = True
        End If

    End Sub

    Private Sub buttonQuoteSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonQuoteSelectAll.Click
        Dim i As Integer

        ' This only changes check marks. Nothing is saved to the globals until OK is clicked.
        For i = 0 To listboxDragDropQuoteColumns.Items.Count - 1
            listboxDragDropQuoteColumns.SetItemCheckState(i, CheckState.Checked)
        Next

    End Sub

    Private Sub buttonQuoteClearAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonQuoteClearAll.Click
        Dim i As Integer

        For i = 0 To listboxDragDropQuoteColumns.Items.Count - 1
            listboxDragDropQuoteColumns.SetItemCheckState(i, CheckState.Unchecked)
        Next

    End Sub

    Private Sub buttonPositionSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonPositionSelectAll.Click
        Dim i As Integer

        For i = 0 To listboxDragDropPositionColumns.Items.Count - 1
            listboxDragDropPositionColumns.SetItemCheckState(i, CheckState.Checked)
        Next

    End Sub

    Private Sub buttonPositionClearAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonPositionClearAll.Click
        Dim i As Integer

        For i = 0 To listboxDragDropPositionColumns.Items.Count - 1
            listboxDragDropPositionColumns.SetItemCheckState(i, CheckState.Unchecked)
        Next

    End Sub

    Private Sub buttonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        Me.Close()
    End Sub

    Private Sub buttonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOk.Click
        Dim i As Integer
        Dim strTemp As String

        ' Replacing the collection rather than editing it means columns unchecked since the form
        ' opened drop out. Each checked name is stored as both value and key.
        cDragDropQuoteColumns = Nothing
        cDragDropQuoteColumns = New Collection

        For i = 0 To listboxDragDropQuoteColumns.CheckedItems.Count - 1
            strTemp = listboxDragDropQuoteColumns.CheckedItems(i)
            cDragDropQuoteColumns.Add(strTemp, strTemp)
        Next

        cDragDropPositionColumns = Nothing
        cDragDropPositionColumns = New Collection

        For i = 0 To listboxDragDropPositionColumns.CheckedItems.Count - 1
            strTemp = listboxDragDropPositionColumns.CheckedItems(i)
            cDragDropPositionColumns.Add(strTemp, strTemp)
        Next

        bDragDropQuoteHeaders = checkDragDropQuoteHeaders.Checked
        bDragDropPositionHeaders = checkDragDropPositionHeaders.Checked

        Me.Close()

    End Sub

    Private Sub DragDropSettings_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        ' The empty string marks that this form is active again rather than being the form that
        ' lost focus.
        RtdGlobal.ExcelHandle.strFormThatLostFocus = ""

    End Sub

    Private Sub DragDropSettings_Deactivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate

        ' Records this form's name, the same key it uses in cCurrentForms, as the form that lost
        ' focus.
        RtdGlobal.ExcelHandle.strFormThatLostFocus = "formDragDropSettings"

    End Sub
End Class
