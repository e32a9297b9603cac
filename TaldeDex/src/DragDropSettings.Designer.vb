<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DragDropSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents listboxDragDropQuoteColumns As System.Windows.Forms.CheckedListBox
    Friend WithEvents checkDragDropQuoteHeaders As System.Windows.Forms.CheckBox
    Friend WithEvents buttonQuoteSelectAll As System.Windows.Forms.Button
    Friend WithEvents buttonQuoteClearAll As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents listboxDragDropPositionColumns As System.Windows.Forms.CheckedListBox
    Friend WithEvents checkDragDropPositionHeaders As System.Windows.Forms.CheckBox
    Friend WithEvents buttonPositionSelectAll As System.Windows.Forms.Button
    Friend WithEvents buttonPositionClearAll As System.Windows.Forms.Button
    Friend WithEvents buttonOk As System.Windows.Forms.Button
    Friend WithEvents buttonCancel As System.Windows.Forms.Button

    'Do not modify the following routine in the code editor.  Use the
    'Windows Forms Designer. The following routine is required by the 
    'Windows Form Designer. If modification is needed, use the Windows Form Designer.  
    'Do not modify the code in the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.buttonQuoteClearAll = New System.Windows.Forms.Button()
        Me.buttonQuoteSelectAll = New System.Windows.Forms.Button()
        Me.checkDragDropQuoteHeaders = New System.Windows.Forms.CheckBox()
        Me.listboxDragDropQuoteColumns = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.buttonPositionClearAll = New System.Windows.Forms.Button()
        Me.buttonPositionSelectAll = New System.Windows.Forms.Button()
        Me.checkDragDropPositionHeaders = New System.Windows.Forms.CheckBox()
        Me.listboxDragDropPositionColumns = New System.Windows.Forms.CheckedListBox()
        Me.buttonOk = New System.Windows.Forms.Button()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.buttonQuoteClearAll)
        Me.GroupBox1.Controls.Add(Me.buttonQuoteSelectAll)
        Me.GroupBox1.Controls.Add(Me.checkDragDropQuoteHeaders)
        Me.GroupBox1.Controls.Add(Me.listboxDragDropQuoteColumns)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(152, 240)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Quote Items"
        '
        'buttonQuoteClearAll
        '
        Me.buttonQuoteClearAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.buttonQuoteClearAll.Location = New System.Drawing.Point(80, 209)
        Me.buttonQuoteClearAll.Name = "buttonQuoteClearAll"
        Me.buttonQuoteClearAll.Size = New System.Drawing.Size(64, 24)
        Me.buttonQuoteClearAll.TabIndex = 3
        Me.buttonQuoteClearAll.Text = "Clear All"
        '
        'buttonQuoteSelectAll
        '
        Me.buttonQuoteSelectAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.buttonQuoteSelectAll.Location = New System.Drawing.Point(8, 209)
        Me.buttonQuoteSelectAll.Name = "buttonQuoteSelectAll"
        Me.buttonQuoteSelectAll.Size = New System.Drawing.Size(64, 24)
        Me.buttonQuoteSelectAll.TabIndex = 2
        Me.buttonQuoteSelectAll.Text = "Select All"
        '
        'checkDragDropQuoteHeaders
        '
        Me.checkDragDropQuoteHeaders.Location = New System.Drawing.Point(8, 189)
        Me.checkDragDropQuoteHeaders.Name = "checkDragDropQuoteHeaders"
        Me.checkDragDropQuoteHeaders.Size = New System.Drawing.Size(140, 16)
        Me.checkDragDropQuoteHeaders.TabIndex = 1
        Me.checkDragDropQuoteHeaders.Text = "Show column headers"
        '
        'listboxDragDropQuoteColumns
        '
        Me.listboxDragDropQuoteColumns.CheckOnClick = True
        Me.listboxDragDropQuoteColumns.Location = New System.Drawing.Point(8, 16)
        Me.listboxDragDropQuoteColumns.Name = "listboxDragDropQuoteColumns"
        Me.listboxDragDropQuoteColumns.Size = New System.Drawing.Size(136, 169)
        Me.listboxDragDropQuoteColumns.TabIndex = 0
        Me.listboxDragDropQuoteColumns.Items.AddRange(New Object() {"Symbol", "Last Price", "Bid Price", "Ask Price", "Change", "%Change", "Last Size", "Bid Size", "Ask Size", "High", "Low", "Open", "Close", "Volume", "Last Time", "Avg Vol", "Ind High", "Ind Low", "Imbalance", "52Wk High", "52Wk Low", "EPS", "PE", "ShrsOut", "Mkt Cap", "Beta", "ExDivDate", "DivFreq", "SpCode", "Cusip", "DivAmt", "VWAP"})
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.buttonPositionClearAll)
        Me.GroupBox2.Controls.Add(Me.buttonPositionSelectAll)
        Me.GroupBox2.Controls.Add(Me.checkDragDropPositionHeaders)
        Me.GroupBox2.Controls.Add(Me.listboxDragDropPositionColumns)
        Me.GroupBox2.Location = New System.Drawing.Point(168, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(152, 240)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Position Items"
        '
        'buttonPositionClearAll
        '
        Me.buttonPositionClearAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.buttonPositionClearAll.Location = New System.Drawing.Point(80, 209)
        Me.buttonPositionClearAll.Name = "buttonPositionClearAll"
        Me.buttonPositionClearAll.Size = New System.Drawing.Size(64, 24)
        Me.buttonPositionClearAll.TabIndex = 7
        Me.buttonPositionClearAll.Text = "Clear All"
        '
        'buttonPositionSelectAll
        '
        Me.buttonPositionSelectAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.buttonPositionSelectAll.Location = New System.Drawing.Point(8, 209)
        Me.buttonPositionSelectAll.Name = "buttonPositionSelectAll"
        Me.buttonPositionSelectAll.Size = New System.Drawing.Size(64, 24)
        Me.buttonPositionSelectAll.TabIndex = 6
        Me.buttonPositionSelectAll.Text = "Select All"
        '
        'checkDragDropPositionHeaders
        '
        Me.checkDragDropPositionHeaders.Location = New System.Drawing.Point(8, 189)
        Me.checkDragDropPositionHeaders.Name = "checkDragDropPositionHeaders"
        Me.checkDragDropPositionHeaders.Size = New System.Drawing.Size(139, 16)
        Me.checkDragDropPositionHeaders.TabIndex = 5
        Me.checkDragDropPositionHeaders.Text = "Show column headers"
        '
        'listboxDragDropPositionColumns
        '
        Me.listboxDragDropPositionColumns.CheckOnClick = True
        Me.listboxDragDropPositionColumns.Location = New System.Drawing.Point(8, 16)
        Me.listboxDragDropPositionColumns.Name = "listboxDragDropPositionColumns"
        Me.listboxDragDropPositionColumns.Size = New System.Drawing.Size(136, 169)
        Me.listboxDragDropPositionColumns.TabIndex = 4
        Me.listboxDragDropPositionColumns.Items.AddRange(New Object() {"Symbol", "Account", "Qty Bot", "Qty Sld", "Pos", "$Unreal", "$Real", "Trds", "$Bot", "$Sld", "$SldLong", "$SldShort", "QtySldLong", "QtySldShort", "$Total P/L", "Opg Pos", "Last Price", "Close Price", "Change", "PosAvgPrc", "OPP"})
        '
        'buttonOk
        '
        Me.buttonOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.buttonOk.Location = New System.Drawing.Point(31, 256)
        Me.buttonOk.Name = "buttonOk"
        Me.buttonOk.Size = New System.Drawing.Size(128, 24)
        Me.buttonOk.TabIndex = 8
        Me.buttonOk.Text = "OK"
        '
        'buttonCancel
        '
        Me.buttonCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.buttonCancel.Location = New System.Drawing.Point(168, 256)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(128, 24)
        Me.buttonCancel.TabIndex = 9
        Me.buttonCancel.Text = "Cancel"
        '
        'DragDropSettings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(325, 287)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonOk)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Name = "DragDropSettings"
        Me.ShowInTaskbar = False
        Me.Text = "Drag 'n Drop Settings"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
