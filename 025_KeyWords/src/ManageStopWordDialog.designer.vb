Partial Class ManageStopWordDialog
    Inherits System.Windows.Forms.Form

    Friend WithEvents cbLngAll As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
    Friend WithEvents cmdAdd As LngSelect.LocalisedControls.Button
    Friend WithEvents cbLng7 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cbLng8 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cbLng9 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cbLng10 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cbLng11 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cmdClose As LngSelect.LocalisedControls.Button
    Friend WithEvents cbLng5 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cbLng4 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cbLng3 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cbLng2 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cbLng1 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cmdEdit As LngSelect.LocalisedControls.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents tsmProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmOpenProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmSaveProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmImportProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdRemove As LngSelect.LocalisedControls.Button
    Friend WithEvents tsmNewProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpeicherunUnterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As LngSelect.LocalisedControls.Label
    Friend WithEvents tsmHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dgvStopWords As StopWordList

    Private Sub InitializeComponent()
        Me.cbLng1 = New LngSelect.LocalisedControls.CheckBox()
        Me.cbLng2 = New LngSelect.LocalisedControls.CheckBox()
        Me.cbLng3 = New LngSelect.LocalisedControls.CheckBox()
        Me.cbLng4 = New LngSelect.LocalisedControls.CheckBox()
        Me.cbLng5 = New LngSelect.LocalisedControls.CheckBox()
        Me.cmdClose = New LngSelect.LocalisedControls.Button()
        Me.cbLng11 = New LngSelect.LocalisedControls.CheckBox()
        Me.cbLng10 = New LngSelect.LocalisedControls.CheckBox()
        Me.cbLng9 = New LngSelect.LocalisedControls.CheckBox()
        Me.cbLng8 = New LngSelect.LocalisedControls.CheckBox()
        Me.cbLng7 = New LngSelect.LocalisedControls.CheckBox()
        Me.cbLngAll = New LngSelect.LocalisedControls.CheckBox()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.cmdAdd = New LngSelect.LocalisedControls.Button()
        Me.cmdEdit = New LngSelect.LocalisedControls.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.tsmProject = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmNewProject = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmOpenProject = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSaveProject = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpeicherunUnterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmImportProject = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdRemove = New LngSelect.LocalisedControls.Button()
        Me.Label1 = New LngSelect.LocalisedControls.Label()
        Me.dgvStopWords = New StopWordList()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.dgvStopWords, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cbLng1
        '
        Me.cbLng1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbLng1.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cbLng1.LngId = CType(0, Long)
        Me.cbLng1.Location = New System.Drawing.Point(336, 76)
        Me.cbLng1.Name = "cbLng1"
        Me.cbLng1.Size = New System.Drawing.Size(169, 17)
        Me.cbLng1.TabIndex = 3
        Me.cbLng1.Text = "cbLng1"
        Me.cbLng1.UseVisualStyleBackColor = True
        '
        'cbLng2
        '
        Me.cbLng2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbLng2.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cbLng2.LngId = CType(0, Long)
        Me.cbLng2.Location = New System.Drawing.Point(336, 99)
        Me.cbLng2.Name = "cbLng2"
        Me.cbLng2.Size = New System.Drawing.Size(169, 17)
        Me.cbLng2.TabIndex = 4
        Me.cbLng2.Text = "cbLng2"
        Me.cbLng2.UseVisualStyleBackColor = True
        '
        'cbLng3
        '
        Me.cbLng3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbLng3.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cbLng3.LngId = CType(0, Long)
        Me.cbLng3.Location = New System.Drawing.Point(336, 122)
        Me.cbLng3.Name = "cbLng3"
        Me.cbLng3.Size = New System.Drawing.Size(169, 17)
        Me.cbLng3.TabIndex = 5
        Me.cbLng3.Text = "cbLng3"
        Me.cbLng3.UseVisualStyleBackColor = True
        '
        'cbLng4
        '
        Me.cbLng4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbLng4.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cbLng4.LngId = CType(0, Long)
        Me.cbLng4.Location = New System.Drawing.Point(336, 145)
        Me.cbLng4.Name = "cbLng4"
        Me.cbLng4.Size = New System.Drawing.Size(169, 17)
        Me.cbLng4.TabIndex = 6
        Me.cbLng4.Text = "cbLng4"
        Me.cbLng4.UseVisualStyleBackColor = True
        '
        'cbLng5
        '
        Me.cbLng5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbLng5.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cbLng5.LngId = CType(0, Long)
        Me.cbLng5.Location = New System.Drawing.Point(336, 168)
        Me.cbLng5.Name = "cbLng5"
        Me.cbLng5.Size = New System.Drawing.Size(169, 17)
        Me.cbLng5.TabIndex = 8
        Me.cbLng5.Text = "cbLng5"
        Me.cbLng5.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdClose.LngId = CType(1999, Long)
        Me.cmdClose.Location = New System.Drawing.Point(410, 306)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(101, 28)
        Me.cmdClose.TabIndex = 11
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cbLng11
        '
        Me.cbLng11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbLng11.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cbLng11.LngId = CType(0, Long)
        Me.cbLng11.Location = New System.Drawing.Point(335, 283)
        Me.cbLng11.Name = "cbLng11"
        Me.cbLng11.Size = New System.Drawing.Size(170, 17)
        Me.cbLng11.TabIndex = 18
        Me.cbLng11.Text = "cbLng11"
        Me.cbLng11.UseVisualStyleBackColor = True
        '
        'cbLng10
        '
        Me.cbLng10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbLng10.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cbLng10.LngId = CType(0, Long)
        Me.cbLng10.Location = New System.Drawing.Point(335, 260)
        Me.cbLng10.Name = "cbLng10"
        Me.cbLng10.Size = New System.Drawing.Size(170, 17)
        Me.cbLng10.TabIndex = 16
        Me.cbLng10.Text = "cbLng10"
        Me.cbLng10.UseVisualStyleBackColor = True
        '
        'cbLng9
        '
        Me.cbLng9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbLng9.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cbLng9.LngId = CType(0, Long)
        Me.cbLng9.Location = New System.Drawing.Point(336, 237)
        Me.cbLng9.Name = "cbLng9"
        Me.cbLng9.Size = New System.Drawing.Size(169, 17)
        Me.cbLng9.TabIndex = 15
        Me.cbLng9.Text = "cbLng9"
        Me.cbLng9.UseVisualStyleBackColor = True
        '
        'cbLng8
        '
        Me.cbLng8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbLng8.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cbLng8.LngId = CType(0, Long)
        Me.cbLng8.Location = New System.Drawing.Point(336, 214)
        Me.cbLng8.Name = "cbLng8"
        Me.cbLng8.Size = New System.Drawing.Size(169, 17)
        Me.cbLng8.TabIndex = 14
        Me.cbLng8.Text = "cbLng8"
        Me.cbLng8.UseVisualStyleBackColor = True
        '
        'cbLng7
        '
        Me.cbLng7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbLng7.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cbLng7.LngId = CType(0, Long)
        Me.cbLng7.Location = New System.Drawing.Point(336, 191)
        Me.cbLng7.Name = "cbLng7"
        Me.cbLng7.Size = New System.Drawing.Size(169, 17)
        Me.cbLng7.TabIndex = 13
        Me.cbLng7.Text = "cbLng7"
        Me.cbLng7.UseVisualStyleBackColor = True
        '
        'cbLngAll
        '
        Me.cbLngAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbLngAll.Checked = True
        Me.cbLngAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbLngAll.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cbLngAll.LngId = CType(42, Long)
        Me.cbLngAll.Location = New System.Drawing.Point(336, 53)
        Me.cbLngAll.Name = "cbLngAll"
        Me.cbLngAll.Size = New System.Drawing.Size(174, 17)
        Me.cbLngAll.TabIndex = 21
        Me.cbLngAll.Text = "All"
        Me.cbLngAll.UseVisualStyleBackColor = True
        '
        'txtFilter
        '
        Me.txtFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilter.Location = New System.Drawing.Point(12, 27)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(318, 20)
        Me.txtFilter.TabIndex = 30
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdAdd.LngId = CType(1221, Long)
        Me.cmdAdd.Location = New System.Drawing.Point(120, 306)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(102, 28)
        Me.cmdAdd.TabIndex = 32
        Me.cmdAdd.Text = "Add new"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdEdit
        '
        Me.cmdEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdEdit.LngId = CType(84, Long)
        Me.cmdEdit.Location = New System.Drawing.Point(12, 306)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(102, 28)
        Me.cmdEdit.TabIndex = 33
        Me.cmdEdit.Text = "Edit"
        Me.cmdEdit.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmProject, Me.tsmHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(517, 24)
        Me.MenuStrip1.TabIndex = 34
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'tsmProject
        '
        Me.tsmProject.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmNewProject, Me.tsmOpenProject, Me.tsmSaveProject, Me.SpeicherunUnterToolStripMenuItem, Me.tsmImportProject, Me.ToolStripSeparator1, Me.tsmClose})
        Me.tsmProject.Name = "tsmProject"
        Me.tsmProject.Size = New System.Drawing.Size(46, 20)
        Me.tsmProject.Text = "Datei"
        '
        'tsmNewProject
        '
        Me.tsmNewProject.Name = "tsmNewProject"
        Me.tsmNewProject.Size = New System.Drawing.Size(169, 22)
        Me.tsmNewProject.Text = "Neu"
        '
        'tsmOpenProject
        '
        Me.tsmOpenProject.Name = "tsmOpenProject"
        Me.tsmOpenProject.Size = New System.Drawing.Size(169, 22)
        Me.tsmOpenProject.Text = "Öffnen"
        '
        'tsmSaveProject
        '
        Me.tsmSaveProject.Name = "tsmSaveProject"
        Me.tsmSaveProject.Size = New System.Drawing.Size(169, 22)
        Me.tsmSaveProject.Text = "Speichern"
        '
        'SpeicherunUnterToolStripMenuItem
        '
        Me.SpeicherunUnterToolStripMenuItem.Name = "SpeicherunUnterToolStripMenuItem"
        Me.SpeicherunUnterToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.SpeicherunUnterToolStripMenuItem.Text = "Speichern unter"
        '
        'tsmImportProject
        '
        Me.tsmImportProject.Name = "tsmImportProject"
        Me.tsmImportProject.Size = New System.Drawing.Size(169, 22)
        Me.tsmImportProject.Text = "Zusammenführen"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(166, 6)
        '
        'tsmClose
        '
        Me.tsmClose.Name = "tsmClose"
        Me.tsmClose.Size = New System.Drawing.Size(169, 22)
        Me.tsmClose.Text = "Schliessen"
        '
        'tsmHelp
        '
        Me.tsmHelp.Name = "tsmHelp"
        Me.tsmHelp.Size = New System.Drawing.Size(24, 20)
        Me.tsmHelp.Text = "?"
        '
        'cmdRemove
        '
        Me.cmdRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdRemove.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.cmdRemove.LngId = CType(1054, Long)
        Me.cmdRemove.Location = New System.Drawing.Point(228, 306)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(102, 28)
        Me.cmdRemove.TabIndex = 35
        Me.cmdRemove.Text = "Remove"
        Me.cmdRemove.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.Label1.LngId = CType(2105, Long)
        Me.Label1.Location = New System.Drawing.Point(336, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "Filter"
        '
        'dgvStopWords
        '
        Me.dgvStopWords.AllowUserToAddRows = False
        Me.dgvStopWords.AllowUserToDeleteRows = False
        Me.dgvStopWords.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvStopWords.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvStopWords.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.dgvStopWords.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStopWords.Filter = Nothing
        Me.dgvStopWords.FilterActive = False
        Me.dgvStopWords.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.dgvStopWords.GridColor = System.Drawing.SystemColors.Control
        Me.dgvStopWords.List = Nothing
        Me.dgvStopWords.Location = New System.Drawing.Point(12, 53)
        Me.dgvStopWords.Name = "dgvStopWords"
        Me.dgvStopWords.RowHeadersVisible = False
        Me.dgvStopWords.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvStopWords.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvStopWords.ShowAllLng = False
        Me.dgvStopWords.Size = New System.Drawing.Size(318, 247)
        Me.dgvStopWords.TabIndex = 0
        '
        'ManageStopWordDialog
        '
        Me.ClientSize = New System.Drawing.Size(517, 346)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.txtFilter)
        Me.Controls.Add(Me.cbLngAll)
        Me.Controls.Add(Me.cbLng11)
        Me.Controls.Add(Me.cbLng10)
        Me.Controls.Add(Me.cbLng9)
        Me.Controls.Add(Me.cbLng8)
        Me.Controls.Add(Me.cbLng7)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cbLng5)
        Me.Controls.Add(Me.cbLng4)
        Me.Controls.Add(Me.cbLng3)
        Me.Controls.Add(Me.cbLng2)
        Me.Controls.Add(Me.cbLng1)
        Me.Controls.Add(Me.dgvStopWords)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(459, 317)
        Me.Name = "ManageStopWordDialog"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.dgvStopWords, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
