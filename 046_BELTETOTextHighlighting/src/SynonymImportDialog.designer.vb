Imports IxsaLix.Diagnostics
Imports LngSelect.LocalisedControls

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SynonymImportDialog
    Inherits IxsaLix.Forms.SipSimpleForm

    Friend WithEvents cmdCancel As LngSelect.LocalisedControls.Button
    Friend WithEvents cmdOk As LngSelect.LocalisedControls.Button
    Friend WithEvents lblInfo As LngSelect.LocalisedControls.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents rbMultiGroup As LngSelect.LocalisedControls.RadioButton
    Friend WithEvents rbOneGroup As LngSelect.LocalisedControls.RadioButton
    Friend WithEvents cbSynGroups As System.Windows.Forms.ComboBox
    Friend WithEvents txtSynList As System.Windows.Forms.TextBox

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SynonymImportDialog))
        Me.txtSynList = New System.Windows.Forms.TextBox()
        Me.cmdOk = New LngSelect.LocalisedControls.Button()
        Me.cmdCancel = New LngSelect.LocalisedControls.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rbMultiGroup = New LngSelect.LocalisedControls.RadioButton()
        Me.rbOneGroup = New LngSelect.LocalisedControls.RadioButton()
        Me.cbSynGroups = New System.Windows.Forms.ComboBox()
        Me.lblInfo = New LngSelect.LocalisedControls.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtSynList
        '
        Me.txtSynList.AcceptsReturn = True
        Me.txtSynList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSynList.Location = New System.Drawing.Point(12, 38)
        Me.txtSynList.Multiline = True
        Me.txtSynList.Name = "txtSynList"
        Me.txtSynList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSynList.Size = New System.Drawing.Size(663, 258)
        Me.txtSynList.TabIndex = 0
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(559, 302)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(116, 23)
        Me.cmdOk.TabIndex = 1
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(559, 327)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(116, 23)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.rbMultiGroup)
        Me.Panel1.Controls.Add(Me.rbOneGroup)
        Me.Panel1.Controls.Add(Me.cbSynGroups)
        Me.Panel1.Location = New System.Drawing.Point(12, 302)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(541, 48)
        Me.Panel1.TabIndex = 6
        '
        'rbMultiGroup
        '
        Me.rbMultiGroup.AutoSize = True
        Me.rbMultiGroup.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.rbMultiGroup.LngId = 2525
        Me.rbMultiGroup.Location = New System.Drawing.Point(3, 25)
        Me.rbMultiGroup.Name = "rbMultiGroup"
        Me.rbMultiGroup.Size = New System.Drawing.Size(288, 18)
        Me.rbMultiGroup.TabIndex = 8
        Me.rbMultiGroup.TabStop = True
        Me.rbMultiGroup.Text = "Neue Gruppe für jedes Synonym erstellen"
        Me.rbMultiGroup.UseVisualStyleBackColor = True
        '
        'rbOneGroup
        '
        Me.rbOneGroup.AutoSize = True
        Me.rbOneGroup.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.rbOneGroup.LngId = 2524
        Me.rbOneGroup.Location = New System.Drawing.Point(3, 6)
        Me.rbOneGroup.Name = "rbOneGroup"
        Me.rbOneGroup.Size = New System.Drawing.Size(208, 18)
        Me.rbOneGroup.TabIndex = 7
        Me.rbOneGroup.TabStop = True
        Me.rbOneGroup.Text = "Zu dieser Gruppe hinzufügen"
        Me.rbOneGroup.UseVisualStyleBackColor = True
        '
        'cbSynGroups
        '
        Me.cbSynGroups.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbSynGroups.FormattingEnabled = True
        Me.cbSynGroups.Location = New System.Drawing.Point(217, 6)
        Me.cbSynGroups.Name = "cbSynGroups"
        Me.cbSynGroups.Size = New System.Drawing.Size(157, 21)
        Me.cbSynGroups.TabIndex = 6
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblInfo.LngId = 2502
        Me.lblInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(666, 14)
        Me.lblInfo.TabIndex = 3
        Me.lblInfo.Text = "Geben Sie pro Zeile ein oder mehrere Synonyme ein. Trennen Sie die Begriff mit Ko" & _
    "mma oder Strichpunkt"
        '
        'SynonymImportDialog
        '
        Me.AcceptButton = Me.cmdOk
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(687, 362)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.txtSynList)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(503, 400)
        Me.Name = "SynonymImportDialog"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
