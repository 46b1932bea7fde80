<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditStopwordDialog
    Inherits System.Windows.Forms.Form

    Friend WithEvents cmdOk As LngSelect.LocalisedControls.Button
    Friend WithEvents cmdCancel As LngSelect.LocalisedControls.Button
    Friend WithEvents lblLng As System.Windows.Forms.Label
    Friend WithEvents txtWord As System.Windows.Forms.TextBox
    Friend WithEvents cbLng As System.Windows.Forms.ComboBox
    Friend WithEvents lblWord As LngSelect.LocalisedControls.Label

    Private Sub InitializeComponent()
        Me.lblWord = New LngSelect.LocalisedControls.Label()
        Me.txtWord = New System.Windows.Forms.TextBox()
        Me.lblLng = New System.Windows.Forms.Label()
        Me.cmdCancel = New LngSelect.LocalisedControls.Button()
        Me.cmdOk = New LngSelect.LocalisedControls.Button()
        Me.cbLng = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'lblWord
        '
        Me.lblWord.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblWord.LngId = CType(0, Long)
        Me.lblWord.Location = New System.Drawing.Point(12, 12)
        Me.lblWord.Name = "lblWord"
        Me.lblWord.Size = New System.Drawing.Size(86, 20)
        Me.lblWord.TabIndex = 1
        Me.lblWord.Text = "Word"
        Me.lblWord.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtWord
        '
        Me.txtWord.Location = New System.Drawing.Point(104, 12)
        Me.txtWord.Name = "txtWord"
        Me.txtWord.Size = New System.Drawing.Size(236, 20)
        Me.txtWord.TabIndex = 0
        '
        'lblLng
        '
        Me.lblLng.Location = New System.Drawing.Point(12, 38)
        Me.lblLng.Name = "lblLng"
        Me.lblLng.Size = New System.Drawing.Size(86, 20)
        Me.lblLng.TabIndex = 3
        Me.lblLng.Text = "Sprache"
        Me.lblLng.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdCancel
        '
        Me.cmdCancel.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdCancel.LngId = CType(0, Long)
        Me.cmdCancel.Location = New System.Drawing.Point(249, 64)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(98, 23)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Abbrechen"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdOk.LngId = CType(0, Long)
        Me.cmdOk.Location = New System.Drawing.Point(160, 64)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(83, 23)
        Me.cmdOk.TabIndex = 4
        Me.cmdOk.Text = "Ok"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cbLng
        '
        Me.cbLng.FormattingEnabled = True
        Me.cbLng.Location = New System.Drawing.Point(104, 37)
        Me.cbLng.Name = "cbLng"
        Me.cbLng.Size = New System.Drawing.Size(139, 21)
        Me.cbLng.TabIndex = 1
        '
        'EditStopwordDialog
        '
        Me.ClientSize = New System.Drawing.Size(359, 101)
        Me.Controls.Add(Me.cbLng)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblLng)
        Me.Controls.Add(Me.txtWord)
        Me.Controls.Add(Me.lblWord)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditStopwordDialog"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
