<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomTextPasteDialog
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtInput As System.Windows.Forms.TextBox
    Friend WithEvents cmdCancel As LngSelect.LocalisedControls.Button
    Friend WithEvents cmdClear As LngSelect.LocalisedControls.Button
    Friend WithEvents cmdPaste As LngSelect.LocalisedControls.Button
    Friend WithEvents cmdOk As LngSelect.LocalisedControls.Button

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CustomTextPasteDialog))
        Me.cmdOk = New LngSelect.LocalisedControls.Button()
        Me.txtInput = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New LngSelect.LocalisedControls.Button()
        Me.cmdClear = New LngSelect.LocalisedControls.Button()
        Me.cmdPaste = New LngSelect.LocalisedControls.Button()
        Me.SuspendLayout()
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdOk.LngId = CType(122, Long)
        Me.cmdOk.Location = New System.Drawing.Point(271, 275)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(100, 23)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'txtInput
        '
        Me.txtInput.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInput.Location = New System.Drawing.Point(12, 12)
        Me.txtInput.Multiline = True
        Me.txtInput.Name = "txtInput"
        Me.txtInput.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInput.Size = New System.Drawing.Size(479, 257)
        Me.txtInput.TabIndex = 1
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdCancel.LngId = CType(24, Long)
        Me.cmdCancel.Location = New System.Drawing.Point(377, 275)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(114, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Abbrechen"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdClear
        '
        Me.cmdClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdClear.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdClear.LngId = CType(270, Long)
        Me.cmdClear.Location = New System.Drawing.Point(132, 275)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(114, 23)
        Me.cmdClear.TabIndex = 3
        Me.cmdClear.Text = "Leeren"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'cmdPaste
        '
        Me.cmdPaste.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdPaste.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdPaste.LngId = CType(706, Long)
        Me.cmdPaste.Location = New System.Drawing.Point(12, 275)
        Me.cmdPaste.Name = "cmdPaste"
        Me.cmdPaste.Size = New System.Drawing.Size(114, 23)
        Me.cmdPaste.TabIndex = 4
        Me.cmdPaste.Text = "Einfügen"
        Me.cmdPaste.UseVisualStyleBackColor = True
        '
        'CustomTextPasteDialog
        '
        Me.AcceptButton = Me.cmdOk
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(503, 310)
        Me.Controls.Add(Me.cmdPaste)
        Me.Controls.Add(Me.cmdClear)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.txtInput)
        Me.Controls.Add(Me.cmdOk)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "CustomTextPasteDialog"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
