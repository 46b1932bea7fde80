<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KeyWordOptionsDialog
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KeyWordOptionsDialog))
        Me.cmdOk = New LngSelect.LocalisedControls.Button()
        Me.cmdCancel = New LngSelect.LocalisedControls.Button()
        Me.cmdSetToDefault = New LngSelect.LocalisedControls.Button()
        Me.GroupBox1 = New LngSelect.LocalisedControls.GroupBox()
        Me.nudDescription = New System.Windows.Forms.NumericUpDown()
        Me.nudClaim = New System.Windows.Forms.NumericUpDown()
        Me.nudAbstract = New System.Windows.Forms.NumericUpDown()
        Me.nudTitle = New System.Windows.Forms.NumericUpDown()
        Me.lblDescription = New LngSelect.LocalisedControls.Label()
        Me.lblClaim = New LngSelect.LocalisedControls.Label()
        Me.lblAbstract = New LngSelect.LocalisedControls.Label()
        Me.lblTitle = New LngSelect.LocalisedControls.Label()
        Me.GroupBox2 = New LngSelect.LocalisedControls.GroupBox()
        Me.cbShowGroups = New LngSelect.LocalisedControls.CheckBox()
        Me.cbShowDetails = New LngSelect.LocalisedControls.CheckBox()
        Me.cbShowSynonyms = New LngSelect.LocalisedControls.CheckBox()
        Me.cbShowAnon = New LngSelect.LocalisedControls.CheckBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.nudDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudClaim, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudAbstract, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOk
        '
        Me.cmdOk.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmdOk.LngId = CType(122, Long)
        Me.cmdOk.Location = New System.Drawing.Point(360, 203)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(108, 23)
        Me.cmdOk.TabIndex = 0
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmdCancel.LngId = CType(24, Long)
        Me.cmdCancel.Location = New System.Drawing.Point(474, 203)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(94, 23)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSetToDefault
        '
        Me.cmdSetToDefault.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmdSetToDefault.LngId = CType(2591, Long)
        Me.cmdSetToDefault.Location = New System.Drawing.Point(11, 140)
        Me.cmdSetToDefault.Name = "cmdSetToDefault"
        Me.cmdSetToDefault.Size = New System.Drawing.Size(130, 23)
        Me.cmdSetToDefault.TabIndex = 10
        Me.cmdSetToDefault.Text = "reset to default"
        Me.cmdSetToDefault.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.nudDescription)
        Me.GroupBox1.Controls.Add(Me.cmdSetToDefault)
        Me.GroupBox1.Controls.Add(Me.nudClaim)
        Me.GroupBox1.Controls.Add(Me.nudAbstract)
        Me.GroupBox1.Controls.Add(Me.nudTitle)
        Me.GroupBox1.Controls.Add(Me.lblDescription)
        Me.GroupBox1.Controls.Add(Me.lblClaim)
        Me.GroupBox1.Controls.Add(Me.lblAbstract)
        Me.GroupBox1.Controls.Add(Me.lblTitle)
        Me.GroupBox1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.GroupBox1.LngId = CType(2590, Long)
        Me.GroupBox1.Location = New System.Drawing.Point(322, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(246, 185)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Set weight"
        '
        'nudDescription
        '
        Me.nudDescription.Location = New System.Drawing.Point(139, 99)
        Me.nudDescription.Maximum = New Decimal(New Integer() {2147483647, 0, 0, 0})
        Me.nudDescription.Minimum = New Decimal(New Integer() {-2147483648, 0, 0, -2147483648})
        Me.nudDescription.Name = "nudDescription"
        Me.nudDescription.Size = New System.Drawing.Size(86, 22)
        Me.nudDescription.TabIndex = 16
        '
        'nudClaim
        '
        Me.nudClaim.Location = New System.Drawing.Point(139, 73)
        Me.nudClaim.Maximum = New Decimal(New Integer() {2147483647, 0, 0, 0})
        Me.nudClaim.Minimum = New Decimal(New Integer() {-2147483648, 0, 0, -2147483648})
        Me.nudClaim.Name = "nudClaim"
        Me.nudClaim.Size = New System.Drawing.Size(86, 22)
        Me.nudClaim.TabIndex = 15
        '
        'nudAbstract
        '
        Me.nudAbstract.Location = New System.Drawing.Point(139, 47)
        Me.nudAbstract.Maximum = New Decimal(New Integer() {2147483647, 0, 0, 0})
        Me.nudAbstract.Minimum = New Decimal(New Integer() {-2147483648, 0, 0, -2147483648})
        Me.nudAbstract.Name = "nudAbstract"
        Me.nudAbstract.Size = New System.Drawing.Size(86, 22)
        Me.nudAbstract.TabIndex = 14
        '
        'nudTitle
        '
        Me.nudTitle.Location = New System.Drawing.Point(139, 21)
        Me.nudTitle.Maximum = New Decimal(New Integer() {2147483647, 0, 0, 0})
        Me.nudTitle.Minimum = New Decimal(New Integer() {-2147483648, 0, 0, -2147483648})
        Me.nudTitle.Name = "nudTitle"
        Me.nudTitle.Size = New System.Drawing.Size(86, 22)
        Me.nudTitle.TabIndex = 13
        '
        'lblDescription
        '
        Me.lblDescription.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblDescription.LngId = CType(1265, Long)
        Me.lblDescription.Location = New System.Drawing.Point(8, 101)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(125, 13)
        Me.lblDescription.TabIndex = 12
        Me.lblDescription.Text = "Description:"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblClaim
        '
        Me.lblClaim.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblClaim.LngId = CType(1264, Long)
        Me.lblClaim.Location = New System.Drawing.Point(8, 75)
        Me.lblClaim.Name = "lblClaim"
        Me.lblClaim.Size = New System.Drawing.Size(125, 13)
        Me.lblClaim.TabIndex = 11
        Me.lblClaim.Text = "Claims:"
        Me.lblClaim.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAbstract
        '
        Me.lblAbstract.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblAbstract.LngId = CType(1263, Long)
        Me.lblAbstract.Location = New System.Drawing.Point(8, 49)
        Me.lblAbstract.Name = "lblAbstract"
        Me.lblAbstract.Size = New System.Drawing.Size(125, 13)
        Me.lblAbstract.TabIndex = 10
        Me.lblAbstract.Text = "Abstract:"
        Me.lblAbstract.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblTitle.LngId = CType(1253, Long)
        Me.lblTitle.Location = New System.Drawing.Point(8, 23)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(125, 13)
        Me.lblTitle.TabIndex = 9
        Me.lblTitle.Text = "Title:"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cbShowGroups)
        Me.GroupBox2.Controls.Add(Me.cbShowDetails)
        Me.GroupBox2.Controls.Add(Me.cbShowSynonyms)
        Me.GroupBox2.Controls.Add(Me.cbShowAnon)
        Me.GroupBox2.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.GroupBox2.LngId = CType(0, Long)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(304, 185)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        '
        'cbShowGroups
        '
        Me.cbShowGroups.AutoSize = True
        Me.cbShowGroups.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cbShowGroups.LngId = CType(2581, Long)
        Me.cbShowGroups.Location = New System.Drawing.Point(6, 42)
        Me.cbShowGroups.Name = "cbShowGroups"
        Me.cbShowGroups.Size = New System.Drawing.Size(109, 18)
        Me.cbShowGroups.TabIndex = 3
        Me.cbShowGroups.Text = "Show groups"
        Me.cbShowGroups.UseVisualStyleBackColor = True
        '
        'cbShowDetails
        '
        Me.cbShowDetails.AutoSize = True
        Me.cbShowDetails.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cbShowDetails.LngId = CType(2583, Long)
        Me.cbShowDetails.Location = New System.Drawing.Point(6, 112)
        Me.cbShowDetails.Name = "cbShowDetails"
        Me.cbShowDetails.Size = New System.Drawing.Size(272, 18)
        Me.cbShowDetails.TabIndex = 2
        Me.cbShowDetails.Text = "Show detailed wordcount and versions"
        Me.cbShowDetails.UseVisualStyleBackColor = True
        '
        'cbShowSynonyms
        '
        Me.cbShowSynonyms.AutoSize = True
        Me.cbShowSynonyms.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cbShowSynonyms.LngId = CType(2582, Long)
        Me.cbShowSynonyms.Location = New System.Drawing.Point(6, 64)
        Me.cbShowSynonyms.Name = "cbShowSynonyms"
        Me.cbShowSynonyms.Size = New System.Drawing.Size(128, 18)
        Me.cbShowSynonyms.TabIndex = 1
        Me.cbShowSynonyms.Text = "Show synonyms"
        Me.cbShowSynonyms.UseVisualStyleBackColor = True
        '
        'cbShowAnon
        '
        Me.cbShowAnon.AutoSize = True
        Me.cbShowAnon.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cbShowAnon.LngId = CType(2580, Long)
        Me.cbShowAnon.Location = New System.Drawing.Point(6, 21)
        Me.cbShowAnon.Name = "cbShowAnon"
        Me.cbShowAnon.Size = New System.Drawing.Size(92, 18)
        Me.cbShowAnon.TabIndex = 0
        Me.cbShowAnon.Text = "Unknowns"
        Me.cbShowAnon.UseVisualStyleBackColor = True
        '
        'KeyWordOptionsDialog
        '
        Me.AcceptButton = Me.cmdOk
        Me.ClientSize = New System.Drawing.Size(580, 234)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "KeyWordOptionsDialog"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.nudDescription, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudClaim, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudAbstract, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTitle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmdCancel As LngSelect.LocalisedControls.Button
    Friend WithEvents cmdSetToDefault As LngSelect.LocalisedControls.Button
    Friend WithEvents GroupBox1 As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents nudDescription As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudClaim As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudAbstract As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudTitle As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblDescription As LngSelect.LocalisedControls.Label
    Friend WithEvents lblClaim As LngSelect.LocalisedControls.Label
    Friend WithEvents lblAbstract As LngSelect.LocalisedControls.Label
    Friend WithEvents lblTitle As LngSelect.LocalisedControls.Label
    Friend WithEvents GroupBox2 As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents cbShowGroups As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cbShowDetails As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cbShowSynonyms As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cbShowAnon As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cmdOk As LngSelect.LocalisedControls.Button
End Class
