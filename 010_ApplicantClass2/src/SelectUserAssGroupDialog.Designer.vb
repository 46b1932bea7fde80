Partial Class SelectUserAssGroupDialog
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Me.lblInfo = New LngSelect.LocalisedControls.Label()
        Me.cmdCancel = New LngSelect.LocalisedControls.Button()
        Me.cmdOK = New LngSelect.LocalisedControls.Button()
        Me.panelAssGroups = New System.Windows.Forms.Panel()
        Me.pbGroups = New System.Windows.Forms.ProgressBar()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdHelp = New LngSelect.LocalisedControls.Button()
        Me.txtFilterGroups = New System.Windows.Forms.TextBox()
        Me.lblSearchGrp = New LngSelect.LocalisedControls.Label()
        Me.pictureSearchGrp = New System.Windows.Forms.PictureBox()
        Me.txtSearchGroups = New System.Windows.Forms.TextBox()
        Me.lblFilterGrp = New LngSelect.LocalisedControls.Label()
        Me.panelAssGroups.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.pictureSearchGrp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblInfo.LngId = CType(0, Long)
        Me.lblInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(340, 13)
        Me.lblInfo.TabIndex = 2
        Me.lblInfo.Text = "Bitte wählen Sie eine oder mehrere Anmeldergruppen aus"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdCancel.LngId = CType(24, Long)
        Me.cmdCancel.Location = New System.Drawing.Point(395, 417)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(162, 22)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Abbrechen"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdOK.LngId = CType(122, Long)
        Me.cmdOK.Location = New System.Drawing.Point(245, 417)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(144, 22)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'panelAssGroups
        '
        Me.panelAssGroups.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelAssGroups.Controls.Add(Me.pbGroups)
        Me.panelAssGroups.Location = New System.Drawing.Point(12, 84)
        Me.panelAssGroups.Name = "panelAssGroups"
        Me.panelAssGroups.Size = New System.Drawing.Size(548, 327)
        Me.panelAssGroups.TabIndex = 3
        '
        'pbGroups
        '
        Me.pbGroups.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbGroups.Location = New System.Drawing.Point(149, 152)
        Me.pbGroups.Name = "pbGroups"
        Me.pbGroups.Size = New System.Drawing.Size(251, 23)
        Me.pbGroups.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.pbGroups.TabIndex = 2
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.cmdHelp, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtFilterGroups, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSearchGrp, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.pictureSearchGrp, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.txtSearchGroups, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblFilterGrp, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 25)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(548, 53)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'cmdHelp
        '
        Me.cmdHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdHelp.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.Color.Blue
        Me.cmdHelp.LngId = CType(1995, Long)
        Me.cmdHelp.Location = New System.Drawing.Point(519, 3)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(26, 21)
        Me.cmdHelp.TabIndex = 15
        Me.cmdHelp.Text = "?"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'txtFilterGroups
        '
        Me.txtFilterGroups.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilterGroups.Enabled = False
        Me.txtFilterGroups.Location = New System.Drawing.Point(3, 30)
        Me.txtFilterGroups.Name = "txtFilterGroups"
        Me.txtFilterGroups.Size = New System.Drawing.Size(252, 20)
        Me.txtFilterGroups.TabIndex = 12
        '
        'lblSearchGrp
        '
        Me.lblSearchGrp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSearchGrp.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblSearchGrp.LngId = CType(2318, Long)
        Me.lblSearchGrp.Location = New System.Drawing.Point(261, 0)
        Me.lblSearchGrp.Name = "lblSearchGrp"
        Me.lblSearchGrp.Size = New System.Drawing.Size(252, 27)
        Me.lblSearchGrp.TabIndex = 11
        Me.lblSearchGrp.Text = "Suche"
        Me.lblSearchGrp.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'pictureSearchGrp
        '
        Me.pictureSearchGrp.ErrorImage = Nothing
        Me.pictureSearchGrp.Image = My.Resources.magnifier_left
        Me.pictureSearchGrp.Location = New System.Drawing.Point(519, 30)
        Me.pictureSearchGrp.Name = "pictureSearchGrp"
        Me.pictureSearchGrp.Size = New System.Drawing.Size(16, 16)
        Me.pictureSearchGrp.TabIndex = 14
        Me.pictureSearchGrp.TabStop = False
        '
        'txtSearchGroups
        '
        Me.txtSearchGroups.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchGroups.Enabled = False
        Me.txtSearchGroups.Location = New System.Drawing.Point(261, 30)
        Me.txtSearchGroups.Name = "txtSearchGroups"
        Me.txtSearchGroups.Size = New System.Drawing.Size(252, 20)
        Me.txtSearchGroups.TabIndex = 13
        '
        'lblFilterGrp
        '
        Me.lblFilterGrp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFilterGrp.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblFilterGrp.LngId = CType(2105, Long)
        Me.lblFilterGrp.Location = New System.Drawing.Point(3, 0)
        Me.lblFilterGrp.Name = "lblFilterGrp"
        Me.lblFilterGrp.Size = New System.Drawing.Size(252, 27)
        Me.lblFilterGrp.TabIndex = 10
        Me.lblFilterGrp.Text = "Filter"
        Me.lblFilterGrp.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SelectUserAssGroupDialog
        '
        Me.ClientSize = New System.Drawing.Size(565, 451)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.panelAssGroups)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Name = "SelectUserAssGroupDialog"
        Me.panelAssGroups.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.pictureSearchGrp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblInfo As LngSelect.LocalisedControls.Label
    Friend WithEvents cmdCancel As LngSelect.LocalisedControls.Button
    Friend WithEvents panelAssGroups As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdHelp As LngSelect.LocalisedControls.Button
    Friend WithEvents txtFilterGroups As System.Windows.Forms.TextBox
    Friend WithEvents lblSearchGrp As LngSelect.LocalisedControls.Label
    Friend WithEvents pictureSearchGrp As System.Windows.Forms.PictureBox
    Friend WithEvents txtSearchGroups As System.Windows.Forms.TextBox
    Friend WithEvents lblFilterGrp As LngSelect.LocalisedControls.Label
    Friend WithEvents cmdOK As LngSelect.LocalisedControls.Button
    Friend WithEvents pbGroups As System.Windows.Forms.ProgressBar

End Class
