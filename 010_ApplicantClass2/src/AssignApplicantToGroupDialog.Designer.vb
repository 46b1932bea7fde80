Partial Class AssignApplicantToGroupDialog

    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MainSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtFilterAss = New System.Windows.Forms.TextBox()
        Me.lblFilterAss = New LngSelect.LocalisedControls.Label()
        Me.panelAss = New System.Windows.Forms.Panel()
        Me.pbAss = New System.Windows.Forms.ProgressBar()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdHelp = New LngSelect.LocalisedControls.Button()
        Me.txtFilterGroups = New System.Windows.Forms.TextBox()
        Me.lblSearchGrp = New LngSelect.LocalisedControls.Label()
        Me.pictureSearchGrp = New System.Windows.Forms.PictureBox()
        Me.txtSearchGroups = New System.Windows.Forms.TextBox()
        Me.lblFilterGrp = New LngSelect.LocalisedControls.Label()
        Me.cmdDeleteGroups = New LngSelect.LocalisedControls.Button()
        Me.cmdCreateNewGroup = New LngSelect.LocalisedControls.Button()
        Me.panelAssGroups = New System.Windows.Forms.Panel()
        Me.pbGroups = New System.Windows.Forms.ProgressBar()
        Me.cmdClose = New LngSelect.LocalisedControls.Button()
        Me.cbHideAssignedApplicant = New LngSelect.LocalisedControls.CheckBox()
        Me.cmsGroups = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NewGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditPermissionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmRemoveAppFromGrp = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.MainSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainSplitContainer.Panel1.SuspendLayout()
        Me.MainSplitContainer.Panel2.SuspendLayout()
        Me.MainSplitContainer.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.panelAss.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.pictureSearchGrp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelAssGroups.SuspendLayout()
        Me.cmsGroups.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainSplitContainer
        '
        Me.MainSplitContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MainSplitContainer.BackColor = System.Drawing.SystemColors.ControlDark
        Me.MainSplitContainer.Location = New System.Drawing.Point(1, 1)
        Me.MainSplitContainer.Margin = New System.Windows.Forms.Padding(1)
        Me.MainSplitContainer.Name = "MainSplitContainer"
        '
        'MainSplitContainer.Panel1
        '
        Me.MainSplitContainer.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.MainSplitContainer.Panel1.Controls.Add(Me.TableLayoutPanel2)
        Me.MainSplitContainer.Panel1.Controls.Add(Me.panelAss)
        '
        'MainSplitContainer.Panel2
        '
        Me.MainSplitContainer.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.MainSplitContainer.Panel2.Controls.Add(Me.TableLayoutPanel1)
        Me.MainSplitContainer.Panel2.Controls.Add(Me.cmdDeleteGroups)
        Me.MainSplitContainer.Panel2.Controls.Add(Me.cmdCreateNewGroup)
        Me.MainSplitContainer.Panel2.Controls.Add(Me.panelAssGroups)
        Me.MainSplitContainer.Size = New System.Drawing.Size(682, 370)
        Me.MainSplitContainer.SplitterDistance = 341
        Me.MainSplitContainer.TabIndex = 0
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.txtFilterAss, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lblFilterAss, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(6, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 14.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(332, 52)
        Me.TableLayoutPanel2.TabIndex = 4
        '
        'txtFilterAss
        '
        Me.txtFilterAss.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilterAss.Enabled = False
        Me.txtFilterAss.Location = New System.Drawing.Point(3, 29)
        Me.txtFilterAss.Name = "txtFilterAss"
        Me.txtFilterAss.Size = New System.Drawing.Size(326, 20)
        Me.txtFilterAss.TabIndex = 3
        '
        'lblFilterAss
        '
        Me.lblFilterAss.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFilterAss.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblFilterAss.LngId = 2105L
        Me.lblFilterAss.Location = New System.Drawing.Point(3, 0)
        Me.lblFilterAss.Name = "lblFilterAss"
        Me.lblFilterAss.Size = New System.Drawing.Size(326, 26)
        Me.lblFilterAss.TabIndex = 3
        Me.lblFilterAss.Text = "Filter"
        Me.lblFilterAss.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'panelAss
        '
        Me.panelAss.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelAss.Controls.Add(Me.pbAss)
        Me.panelAss.Location = New System.Drawing.Point(6, 59)
        Me.panelAss.Name = "panelAss"
        Me.panelAss.Size = New System.Drawing.Size(332, 274)
        Me.panelAss.TabIndex = 0
        '
        'pbAss
        '
        Me.pbAss.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbAss.Location = New System.Drawing.Point(47, 130)
        Me.pbAss.Name = "pbAss"
        Me.pbAss.Size = New System.Drawing.Size(248, 23)
        Me.pbAss.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.pbAss.TabIndex = 0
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(331, 53)
        Me.TableLayoutPanel1.TabIndex = 11
        '
        'cmdHelp
        '
        Me.cmdHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdHelp.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ForeColor = System.Drawing.Color.Blue
        Me.cmdHelp.LngId = 1995L
        Me.cmdHelp.Location = New System.Drawing.Point(301, 3)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(27, 21)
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
        Me.txtFilterGroups.Size = New System.Drawing.Size(143, 20)
        Me.txtFilterGroups.TabIndex = 12
        '
        'lblSearchGrp
        '
        Me.lblSearchGrp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSearchGrp.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblSearchGrp.LngId = 2318L
        Me.lblSearchGrp.Location = New System.Drawing.Point(152, 0)
        Me.lblSearchGrp.Name = "lblSearchGrp"
        Me.lblSearchGrp.Size = New System.Drawing.Size(143, 27)
        Me.lblSearchGrp.TabIndex = 11
        Me.lblSearchGrp.Text = "Search"
        Me.lblSearchGrp.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'pictureSearchGrp
        '
        Me.pictureSearchGrp.ErrorImage = Nothing
        Me.pictureSearchGrp.Image = My.Resources.magnifier_left
        Me.pictureSearchGrp.Location = New System.Drawing.Point(301, 30)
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
        Me.txtSearchGroups.Location = New System.Drawing.Point(152, 30)
        Me.txtSearchGroups.Name = "txtSearchGroups"
        Me.txtSearchGroups.Size = New System.Drawing.Size(143, 20)
        Me.txtSearchGroups.TabIndex = 13
        '
        'lblFilterGrp
        '
        Me.lblFilterGrp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFilterGrp.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblFilterGrp.LngId = 2105L
        Me.lblFilterGrp.Location = New System.Drawing.Point(3, 0)
        Me.lblFilterGrp.Name = "lblFilterGrp"
        Me.lblFilterGrp.Size = New System.Drawing.Size(143, 27)
        Me.lblFilterGrp.TabIndex = 10
        Me.lblFilterGrp.Text = "Filter"
        Me.lblFilterGrp.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cmdDeleteGroups
        '
        Me.cmdDeleteGroups.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteGroups.Enabled = False
        Me.cmdDeleteGroups.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdDeleteGroups.LngId = 7077L
        Me.cmdDeleteGroups.Location = New System.Drawing.Point(6, 339)
        Me.cmdDeleteGroups.Name = "cmdDeleteGroups"
        Me.cmdDeleteGroups.Size = New System.Drawing.Size(171, 23)
        Me.cmdDeleteGroups.TabIndex = 4
        Me.cmdDeleteGroups.Text = "Delete Group"
        Me.cmdDeleteGroups.UseVisualStyleBackColor = True
        '
        'cmdCreateNewGroup
        '
        Me.cmdCreateNewGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCreateNewGroup.Enabled = False
        Me.cmdCreateNewGroup.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdCreateNewGroup.LngId = 2709L
        Me.cmdCreateNewGroup.Location = New System.Drawing.Point(183, 339)
        Me.cmdCreateNewGroup.Name = "cmdCreateNewGroup"
        Me.cmdCreateNewGroup.Size = New System.Drawing.Size(151, 23)
        Me.cmdCreateNewGroup.TabIndex = 3
        Me.cmdCreateNewGroup.Text = "Create new group"
        Me.cmdCreateNewGroup.UseVisualStyleBackColor = True
        '
        'panelAssGroups
        '
        Me.panelAssGroups.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelAssGroups.Controls.Add(Me.pbGroups)
        Me.panelAssGroups.Location = New System.Drawing.Point(3, 59)
        Me.panelAssGroups.Name = "panelAssGroups"
        Me.panelAssGroups.Size = New System.Drawing.Size(331, 274)
        Me.panelAssGroups.TabIndex = 0
        '
        'pbGroups
        '
        Me.pbGroups.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbGroups.Location = New System.Drawing.Point(43, 130)
        Me.pbGroups.Name = "pbGroups"
        Me.pbGroups.Size = New System.Drawing.Size(251, 23)
        Me.pbGroups.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.pbGroups.TabIndex = 1
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdClose.LngId = 1999L
        Me.cmdClose.Location = New System.Drawing.Point(529, 378)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(151, 23)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cbHideAssignedApplicant
        '
        Me.cbHideAssignedApplicant.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbHideAssignedApplicant.AutoSize = True
        Me.cbHideAssignedApplicant.Enabled = False
        Me.cbHideAssignedApplicant.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cbHideAssignedApplicant.LngId = 2732L
        Me.cbHideAssignedApplicant.Location = New System.Drawing.Point(7, 382)
        Me.cbHideAssignedApplicant.Name = "cbHideAssignedApplicant"
        Me.cbHideAssignedApplicant.Size = New System.Drawing.Size(280, 17)
        Me.cbHideAssignedApplicant.TabIndex = 3
        Me.cbHideAssignedApplicant.Text = "Hide applicants which are already in a group"
        Me.cbHideAssignedApplicant.UseVisualStyleBackColor = True
        '
        'cmsGroups
        '
        Me.cmsGroups.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewGroupToolStripMenuItem, Me.DeleteGroupToolStripMenuItem, Me.RenameToolStripMenuItem, Me.EditPermissionsToolStripMenuItem, Me.ToolStripSeparator1, Me.tsmRemoveAppFromGrp})
        Me.cmsGroups.Name = "cmsGroups"
        Me.cmsGroups.Size = New System.Drawing.Size(238, 120)
        '
        'NewGroupToolStripMenuItem
        '
        Me.NewGroupToolStripMenuItem.Name = "NewGroupToolStripMenuItem"
        Me.NewGroupToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.NewGroupToolStripMenuItem.Text = "NewGroup"
        '
        'DeleteGroupToolStripMenuItem
        '
        Me.DeleteGroupToolStripMenuItem.Name = "DeleteGroupToolStripMenuItem"
        Me.DeleteGroupToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.DeleteGroupToolStripMenuItem.Text = "DeleteGroup"
        '
        'RenameToolStripMenuItem
        '
        Me.RenameToolStripMenuItem.Name = "RenameToolStripMenuItem"
        Me.RenameToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.RenameToolStripMenuItem.Text = "Rename"
        '
        'EditPermissionsToolStripMenuItem
        '
        Me.EditPermissionsToolStripMenuItem.Name = "EditPermissionsToolStripMenuItem"
        Me.EditPermissionsToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.EditPermissionsToolStripMenuItem.Text = "Edit Permissions"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(234, 6)
        '
        'tsmRemoveAppFromGrp
        '
        Me.tsmRemoveAppFromGrp.Name = "tsmRemoveAppFromGrp"
        Me.tsmRemoveAppFromGrp.Size = New System.Drawing.Size(237, 22)
        Me.tsmRemoveAppFromGrp.Text = "Remove ApplicantsFromGroup"
        '
        'AssignApplicantToGroupDialog
        '
        Me.ClientSize = New System.Drawing.Size(685, 416)
        Me.Controls.Add(Me.cbHideAssignedApplicant)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.MainSplitContainer)
        Me.Name = "AssignApplicantToGroupDialog"
        Me.MainSplitContainer.Panel1.ResumeLayout(False)
        Me.MainSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.MainSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainSplitContainer.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.panelAss.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.pictureSearchGrp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelAssGroups.ResumeLayout(False)
        Me.cmsGroups.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmRemoveAppFromGrp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblFilterAss As LngSelect.LocalisedControls.Label
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents txtFilterAss As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdHelp As LngSelect.LocalisedControls.Button
    Friend WithEvents txtFilterGroups As System.Windows.Forms.TextBox
    Friend WithEvents lblFilterGrp As LngSelect.LocalisedControls.Label
    Friend WithEvents lblSearchGrp As LngSelect.LocalisedControls.Label
    Friend WithEvents pictureSearchGrp As System.Windows.Forms.PictureBox
    Friend WithEvents txtSearchGroups As System.Windows.Forms.TextBox
    Friend WithEvents RenameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents panelAssGroups As System.Windows.Forms.Panel
    Friend WithEvents panelAss As System.Windows.Forms.Panel
    Friend WithEvents cmdClose As LngSelect.LocalisedControls.Button
    Friend WithEvents cbHideAssignedApplicant As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cmdCreateNewGroup As LngSelect.LocalisedControls.Button
    Friend WithEvents MainSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents cmdDeleteGroups As LngSelect.LocalisedControls.Button
    Friend WithEvents pbAss As System.Windows.Forms.ProgressBar
    Friend WithEvents pbGroups As System.Windows.Forms.ProgressBar
    Friend WithEvents cmsGroups As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents NewGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditPermissionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
