<Global.System.Runtime.InteropServices.Guid("DCB58B88-2CC6-4FAE-BE82-FDA14E45D945")> _
<Global.System.Runtime.InteropServices.ProgId("TaldeDex.NewPositionSettings")> _
Partial Class NewPositionSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents radioInsertLast As System.Windows.Forms.RadioButton
    Friend WithEvents radioInsertCustom As System.Windows.Forms.RadioButton
    Friend WithEvents radioPasteLast As System.Windows.Forms.RadioButton
    Friend WithEvents radioPasteCustom As System.Windows.Forms.RadioButton
    Friend WithEvents buttonCancel As System.Windows.Forms.Button
    Friend WithEvents buttonOk As System.Windows.Forms.Button
    Friend WithEvents textboxCustomCell As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.radioPasteCustom = New System.Windows.Forms.RadioButton
        Me.radioPasteLast = New System.Windows.Forms.RadioButton
        Me.radioInsertCustom = New System.Windows.Forms.RadioButton
        Me.radioInsertLast = New System.Windows.Forms.RadioButton
        Me.buttonCancel = New System.Windows.Forms.Button
        Me.buttonOk = New System.Windows.Forms.Button
        Me.textboxCustomCell = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.textboxCustomCell)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.radioPasteCustom)
        Me.GroupBox1.Controls.Add(Me.radioPasteLast)
        Me.GroupBox1.Controls.Add(Me.radioInsertCustom)
        Me.GroupBox1.Controls.Add(Me.radioInsertLast)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(328, 162)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Settings"
        '
        'radioPasteCustom
        '
        Me.radioPasteCustom.Location = New System.Drawing.Point(16, 88)
        Me.radioPasteCustom.Name = "radioPasteCustom"
        Me.radioPasteCustom.Size = New System.Drawing.Size(200, 24)
        Me.radioPasteCustom.TabIndex = 3
        Me.radioPasteCustom.TabStop = True
        Me.radioPasteCustom.Text = "Paste new positions at custom cell"
        '
        'radioPasteLast
        '
        Me.radioPasteLast.Location = New System.Drawing.Point(16, 64)
        Me.radioPasteLast.Name = "radioPasteLast"
        Me.radioPasteLast.Size = New System.Drawing.Size(296, 24)
        Me.radioPasteLast.TabIndex = 2
        Me.radioPasteLast.TabStop = True
        Me.radioPasteLast.Text = "Paste new positions at the end of the last pasted area"
        '
        'radioInsertCustom
        '
        Me.radioInsertCustom.Location = New System.Drawing.Point(16, 40)
        Me.radioInsertCustom.Name = "radioInsertCustom"
        Me.radioInsertCustom.Size = New System.Drawing.Size(200, 24)
        Me.radioInsertCustom.TabIndex = 1
        Me.radioInsertCustom.TabStop = True
        Me.radioInsertCustom.Text = "Insert new positions at custom cell"
        '
        'radioInsertLast
        '
        Me.radioInsertLast.Location = New System.Drawing.Point(16, 16)
        Me.radioInsertLast.Name = "radioInsertLast"
        Me.radioInsertLast.Size = New System.Drawing.Size(304, 24)
        Me.radioInsertLast.TabIndex = 0
        Me.radioInsertLast.TabStop = True
        Me.radioInsertLast.Text = "Insert new positions at the end of the last pasted area"
        '
        'buttonCancel
        '
        Me.buttonCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.buttonCancel.Location = New System.Drawing.Point(240, 178)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(96, 24)
        Me.buttonCancel.TabIndex = 2
        Me.buttonCancel.Text = "Cancel"
        '
        'buttonOk
        '
        Me.buttonOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.buttonOk.Location = New System.Drawing.Point(137, 178)
        Me.buttonOk.Name = "buttonOk"
        Me.buttonOk.Size = New System.Drawing.Size(96, 24)
        Me.buttonOk.TabIndex = 1
        Me.buttonOk.Text = "Save"
        '
        'textboxCustomCell
        '
        Me.textboxCustomCell.Location = New System.Drawing.Point(33, 132)
        Me.textboxCustomCell.Name = "textboxCustomCell"
        Me.textboxCustomCell.Size = New System.Drawing.Size(144, 20)
        Me.textboxCustomCell.TabIndex = 5
        Me.textboxCustomCell.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(31, 116)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Custom cell:"
        '
        'NewPositionSettings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(343, 209)
        Me.Controls.Add(Me.buttonOk)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "NewPositionSettings"
        Me.ShowInTaskbar = False
        Me.Text = "New Position Settings"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
