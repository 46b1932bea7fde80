Partial Class SynonymGroupDialog
    Inherits IxsaLix.Forms.SipSimpleForm

#Region "Windows Form Designer generated code "

	Protected Sub InitializeComponent()
Dim ListOptions2 As New BELTETO.UO.ListOptions
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SynonymGroupDialog))
		Me.gbColor = New LngSelect.LocalisedControls.GroupBox()
		Me.cmdChangeBgColor = New LngSelect.LocalisedControls.Button()
		Me.cmdChangeForeColor = New LngSelect.LocalisedControls.Button()
		Me.txtBackColor = New System.Windows.Forms.TextBox()
		Me.txtForeColor = New System.Windows.Forms.TextBox()
		Me.txtBackColor_caption = New LngSelect.LocalisedControls.Label()
		Me.txtForeColor_caption = New LngSelect.LocalisedControls.Label()
		Me.txtSynGrpName = New System.Windows.Forms.TextBox()
		Me.cmdOk = New LngSelect.LocalisedControls.Button()
		Me.cmdCancel = New LngSelect.LocalisedControls.Button()
		Me.SynonymList1 = New SynonymList()
		Me.lblName = New LngSelect.LocalisedControls.Label()
		Me.lblSynonyms = New LngSelect.LocalisedControls.Label()
		Me.gbAttributes = New LngSelect.LocalisedControls.GroupBox()
		Me.cbUnderlined = New LngSelect.LocalisedControls.CheckBox()
		Me.cbItalic = New LngSelect.LocalisedControls.CheckBox()
		Me.cbStrikeout = New LngSelect.LocalisedControls.CheckBox()
		Me.cbBold = New LngSelect.LocalisedControls.CheckBox()
		Me.gbColor.SuspendLayout()
		Me.gbAttributes.SuspendLayout()
		Me.SuspendLayout()
		'
		'gbColor
		'
		Me.gbColor.Controls.Add(Me.cmdChangeBgColor)
		Me.gbColor.Controls.Add(Me.cmdChangeForeColor)
		Me.gbColor.Controls.Add(Me.txtBackColor)
		Me.gbColor.Controls.Add(Me.txtForeColor)
		Me.gbColor.Controls.Add(Me.txtBackColor_caption)
		Me.gbColor.Controls.Add(Me.txtForeColor_caption)
		Me.gbColor.Font = New System.Drawing.Font("Verdana", 8.25!)
		Me.gbColor.LngId = 2467
		Me.gbColor.Location = New System.Drawing.Point(9, 60)
		Me.gbColor.Name = "gbColor"
		Me.gbColor.Size = New System.Drawing.Size(252, 76)
		Me.gbColor.TabIndex = 1
		Me.gbColor.TabStop = False
		Me.gbColor.Text = "Colour"
		'
		'cmdChangeBgColor
		'
		Me.cmdChangeBgColor.Font = New System.Drawing.Font("Verdana", 8.25!)
		Me.cmdChangeBgColor.LngId = 158
		Me.cmdChangeBgColor.Location = New System.Drawing.Point(211, 42)
		Me.cmdChangeBgColor.Name = "cmdChangeBgColor"
		Me.cmdChangeBgColor.Size = New System.Drawing.Size(35, 20)
		Me.cmdChangeBgColor.TabIndex = 5
		Me.cmdChangeBgColor.Text = "..."
		Me.cmdChangeBgColor.UseVisualStyleBackColor = True
		'
		'cmdChangeForeColor
		'
		Me.cmdChangeForeColor.Font = New System.Drawing.Font("Verdana", 8.25!)
		Me.cmdChangeForeColor.LngId = 158
		Me.cmdChangeForeColor.Location = New System.Drawing.Point(211, 16)
		Me.cmdChangeForeColor.Name = "cmdChangeForeColor"
		Me.cmdChangeForeColor.Size = New System.Drawing.Size(35, 20)
		Me.cmdChangeForeColor.TabIndex = 4
		Me.cmdChangeForeColor.Text = "..."
		Me.cmdChangeForeColor.UseVisualStyleBackColor = True
		'
		'txtBackColor
		'
		Me.txtBackColor.Location = New System.Drawing.Point(105, 42)
		Me.txtBackColor.Name = "txtBackColor"
		Me.txtBackColor.Size = New System.Drawing.Size(100, 21)
		Me.txtBackColor.TabIndex = 3
		'
		'txtForeColor
		'
		Me.txtForeColor.Location = New System.Drawing.Point(105, 16)
		Me.txtForeColor.Name = "txtForeColor"
		Me.txtForeColor.Size = New System.Drawing.Size(100, 21)
		Me.txtForeColor.TabIndex = 2
		'
		'txtBackColor_caption
		'
		Me.txtBackColor_caption.AutoSize = True
		Me.txtBackColor_caption.Font = New System.Drawing.Font("Verdana", 8.25!)
		Me.txtBackColor_caption.LngId = 2469
		Me.txtBackColor_caption.Location = New System.Drawing.Point(6, 45)
		Me.txtBackColor_caption.Name = "txtBackColor_caption"
		Me.txtBackColor_caption.Size = New System.Drawing.Size(75, 13)
		Me.txtBackColor_caption.TabIndex = 1
		Me.txtBackColor_caption.Text = "Background"
		'
		'txtForeColor_caption
		'
		Me.txtForeColor_caption.AutoSize = True
		Me.txtForeColor_caption.Font = New System.Drawing.Font("Verdana", 8.25!)
		Me.txtForeColor_caption.LngId = 2471
		Me.txtForeColor_caption.Location = New System.Drawing.Point(6, 19)
		Me.txtForeColor_caption.Name = "txtForeColor_caption"
		Me.txtForeColor_caption.Size = New System.Drawing.Size(73, 13)
		Me.txtForeColor_caption.TabIndex = 0
		Me.txtForeColor_caption.Text = "Font Colour"
		'
		'txtSynGrpName
		'
		Me.txtSynGrpName.Font = New System.Drawing.Font("Verdana", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSynGrpName.Location = New System.Drawing.Point(12, 18)
		Me.txtSynGrpName.Name = "txtSynGrpName"
		Me.txtSynGrpName.Size = New System.Drawing.Size(547, 40)
		Me.txtSynGrpName.TabIndex = 0
		'
		'cmdOk
		'
		Me.cmdOk.Font = New System.Drawing.Font("Verdana", 8.25!)
		Me.cmdOk.LngId = 122
		Me.cmdOk.Location = New System.Drawing.Point(316, 338)
		Me.cmdOk.Name = "cmdOk"
		Me.cmdOk.Size = New System.Drawing.Size(106, 31)
		Me.cmdOk.TabIndex = 1
		Me.cmdOk.Text = "OK"
		Me.cmdOk.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Font = New System.Drawing.Font("Verdana", 8.25!)
		Me.cmdCancel.LngId = 24
		Me.cmdCancel.Location = New System.Drawing.Point(428, 338)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(131, 31)
		Me.cmdCancel.TabIndex = 2
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'SynonymList1
		'
		Me.SynonymList1.AllowColumnReorder = True
		Me.SynonymList1.AllowDrop = True
		Me.SynonymList1.CheckBoxes = True
		Me.SynonymList1.LabelEdit = True
		ListOptions2.AllowAdd = True
		ListOptions2.AllowEdit = True
		ListOptions2.ItemsCheckable = True
		ListOptions2.ItemsCheckAttribute = "visible"
		Me.SynonymList1.List = CType(Nothing, BELTETO.UO.IUserObjectList(Of Synonym))
		Me.SynonymList1.Location = New System.Drawing.Point(12, 148)
		Me.SynonymList1.Name = "SynonymList1"
		Me.SynonymList1.Options = ListOptions2
		Me.SynonymList1.Size = New System.Drawing.Size(547, 184)
		Me.SynonymList1.TabIndex = 3
		Me.SynonymList1.UseCompatibleStateImageBehavior = False
		Me.SynonymList1.View = System.Windows.Forms.View.Details
		'
		'lblName
		'
		Me.lblName.AutoSize = True
		Me.lblName.Font = New System.Drawing.Font("Verdana", 8.25!)
		Me.lblName.LngId = 2466
		Me.lblName.Location = New System.Drawing.Point(12, 5)
		Me.lblName.Name = "lblName"
		Me.lblName.Size = New System.Drawing.Size(40, 13)
		Me.lblName.TabIndex = 4
		Me.lblName.Text = "Name"
		'
		'lblSynonyms
		'
		Me.lblSynonyms.AutoSize = True
		Me.lblSynonyms.Font = New System.Drawing.Font("Verdana", 8.25!)
		Me.lblSynonyms.LngId = 2468
		Me.lblSynonyms.Location = New System.Drawing.Point(9, 132)
		Me.lblSynonyms.Name = "lblSynonyms"
		Me.lblSynonyms.Size = New System.Drawing.Size(72, 13)
		Me.lblSynonyms.TabIndex = 5
		Me.lblSynonyms.Text = "Synonyms:"
		'
		'gbAttributes
		'
		Me.gbAttributes.Controls.Add(Me.cbUnderlined)
		Me.gbAttributes.Controls.Add(Me.cbItalic)
		Me.gbAttributes.Controls.Add(Me.cbStrikeout)
		Me.gbAttributes.Controls.Add(Me.cbBold)
		Me.gbAttributes.Font = New System.Drawing.Font("Verdana", 8.25!)
		Me.gbAttributes.LngId = 2453
		Me.gbAttributes.Location = New System.Drawing.Point(267, 60)
		Me.gbAttributes.Name = "gbAttributes"
		Me.gbAttributes.Size = New System.Drawing.Size(292, 76)
		Me.gbAttributes.TabIndex = 6
		Me.gbAttributes.TabStop = False
		Me.gbAttributes.Text = "Attributes"
		'
		'cbUnderlined
		'
		Me.cbUnderlined.AutoSize = True
		Me.cbUnderlined.Font = New System.Drawing.Font("Verdana", 8.25!)
		Me.cbUnderlined.LngId = 2454
		Me.cbUnderlined.Location = New System.Drawing.Point(91, 18)
		Me.cbUnderlined.Name = "cbUnderlined"
		Me.cbUnderlined.Size = New System.Drawing.Size(79, 17)
		Me.cbUnderlined.TabIndex = 1
		Me.cbUnderlined.Text = "underline"
		Me.cbUnderlined.UseVisualStyleBackColor = True
		'
		'cbItalic
		'
		Me.cbItalic.AutoSize = True
		Me.cbItalic.Font = New System.Drawing.Font("Verdana", 8.25!)
		Me.cbItalic.LngId = 2455
		Me.cbItalic.Location = New System.Drawing.Point(6, 44)
		Me.cbItalic.Name = "cbItalic"
		Me.cbItalic.Size = New System.Drawing.Size(52, 17)
		Me.cbItalic.TabIndex = 4
		Me.cbItalic.Text = "italic"
		Me.cbItalic.UseVisualStyleBackColor = True
		'
		'cbStrikeout
		'
		Me.cbStrikeout.AutoSize = True
		Me.cbStrikeout.Font = New System.Drawing.Font("Verdana", 8.25!)
		Me.cbStrikeout.LngId = 2456
		Me.cbStrikeout.Location = New System.Drawing.Point(91, 44)
		Me.cbStrikeout.Name = "cbStrikeout"
		Me.cbStrikeout.Size = New System.Drawing.Size(102, 17)
		Me.cbStrikeout.TabIndex = 2
		Me.cbStrikeout.Text = "strikethrough"
		Me.cbStrikeout.UseVisualStyleBackColor = True
		'
		'cbBold
		'
		Me.cbBold.AutoSize = True
		Me.cbBold.Font = New System.Drawing.Font("Verdana", 8.25!)
		Me.cbBold.LngId = 2457
		Me.cbBold.Location = New System.Drawing.Point(6, 18)
		Me.cbBold.Name = "cbBold"
		Me.cbBold.Size = New System.Drawing.Size(50, 17)
		Me.cbBold.TabIndex = 3
		Me.cbBold.Text = "bold"
		Me.cbBold.UseVisualStyleBackColor = True
		'
		'SynonymGroupDialog
		'
		Me.AcceptButton = Me.cmdOk
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(571, 381)
		Me.Controls.Add(Me.lblSynonyms)
		Me.Controls.Add(Me.lblName)
		Me.Controls.Add(Me.SynonymList1)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOk)
		Me.Controls.Add(Me.txtSynGrpName)
		Me.Controls.Add(Me.gbColor)
		Me.Controls.Add(Me.gbAttributes)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "SynonymGroupDialog"
		Me.gbColor.ResumeLayout(False)
		Me.gbColor.PerformLayout()
		Me.gbAttributes.ResumeLayout(False)
		Me.gbAttributes.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

#End Region

    Friend WithEvents SynonymList1 As SynonymList
    Friend WithEvents cmdCancel As LngSelect.LocalisedControls.Button
    Friend WithEvents lblName As LngSelect.LocalisedControls.Label
    Friend WithEvents lblSynonyms As LngSelect.LocalisedControls.Label
    Friend WithEvents cmdOk As LngSelect.LocalisedControls.Button
    Friend WithEvents CheckBox1 As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents txtSynGrpName As System.Windows.Forms.TextBox
    Friend WithEvents txtForeColor_caption As LngSelect.LocalisedControls.Label
    Friend WithEvents txtBackColor_caption As LngSelect.LocalisedControls.Label
    Friend WithEvents txtForeColor As System.Windows.Forms.TextBox
    Friend WithEvents txtBackColor As System.Windows.Forms.TextBox
    Friend WithEvents cmdChangeForeColor As LngSelect.LocalisedControls.Button
    Friend WithEvents cmdChangeBgColor As LngSelect.LocalisedControls.Button
    Friend WithEvents gbAttributes As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents cbUnderlined As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cbItalic As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cbStrikeout As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cbBold As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents gbColor As LngSelect.LocalisedControls.GroupBox
End Class
