Partial Class FulltextDialog
    Inherits IxsaLix.Forms.SipSimpleForm

    Private Sub InitializeComponent()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.cbStayFixed = New LngSelect.LocalisedControls.CheckBox
        Me.lblCurrentHit = New LngSelect.LocalisedControls.Label
        Me.cmdEditSchema = New LngSelect.LocalisedControls.SipSimpleButton
        Me.cmdSearch = New LngSelect.LocalisedControls.SipSimpleButton
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.cbEnableSchema = New LngSelect.LocalisedControls.CheckBox
        Me.JumpToDescription = New BELTETO.FulltextViewer.JumpControl
        Me.JumpToClaim = New BELTETO.FulltextViewer.JumpControl
        Me.JumpToAbstract = New BELTETO.FulltextViewer.JumpControl
        Me.ShRtfBox1 = New BELTETO.TextHighlighting.ShRtfBox
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.cmdEditSchema, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Panel1.Controls.Add(Me.cbStayFixed)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblCurrentHit)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmdEditSchema)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmdSearch)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtSearch)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cbEnableSchema)
        Me.SplitContainer1.Panel1.Controls.Add(Me.JumpToDescription)
        Me.SplitContainer1.Panel1.Controls.Add(Me.JumpToClaim)
        Me.SplitContainer1.Panel1.Controls.Add(Me.JumpToAbstract)
        Me.SplitContainer1.Panel1MinSize = 35
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.Panel2.Controls.Add(Me.ShRtfBox1)
        Me.SplitContainer1.Panel2.Padding = New System.Windows.Forms.Padding(9, 0, 0, 0)
        Me.SplitContainer1.Panel2MinSize = 100
        Me.SplitContainer1.Size = New System.Drawing.Size(826, 606)
        Me.SplitContainer1.SplitterDistance = 100
        Me.SplitContainer1.TabIndex = 0
        '
        'cbStayFixed
        '
        Me.cbStayFixed.AutoSize = True
        Me.cbStayFixed.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbStayFixed.LngId = 2624
        Me.cbStayFixed.Location = New System.Drawing.Point(393, 16)
        Me.cbStayFixed.Name = "cbStayFixed"
        Me.cbStayFixed.Size = New System.Drawing.Size(131, 17)
        Me.cbStayFixed.TabIndex = 7
        Me.cbStayFixed.Text = "Stay at this patent"
        Me.cbStayFixed.UseVisualStyleBackColor = True
        '
        'lblCurrentHit
        '
        Me.lblCurrentHit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCurrentHit.AutoSize = True
        Me.lblCurrentHit.Location = New System.Drawing.Point(641, 64)
        Me.lblCurrentHit.Name = "lblCurrentHit"
        Me.lblCurrentHit.Size = New System.Drawing.Size(80, 13)
        Me.lblCurrentHit.TabIndex = 6
        Me.lblCurrentHit.Text = "1010/1010 A"
        '
        'cmdEditSchema
        '
        Me.cmdEditSchema.AllowDrag = False
        Me.cmdEditSchema.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEditSchema.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdEditSchema.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdEditSchema.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.RoundedRectangle
        Me.cmdEditSchema.ButtonText = "Highlighting bearbeiten"
        Me.cmdEditSchema.Checked = False
        Me.cmdEditSchema.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Auto17
        Me.cmdEditSchema.DrawEdge = True
        Me.cmdEditSchema.FixedBackColor = System.Drawing.SystemColors.Control
        Me.cmdEditSchema.FixedMStat = IxsaLix.Controls.Constants.MouseState.None
        Me.cmdEditSchema.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.cmdEditSchema.GlowEnabled = False
        Me.cmdEditSchema.Image = Nothing
        Me.cmdEditSchema.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Center
        Me.cmdEditSchema.Location = New System.Drawing.Point(642, 10)
        Me.cmdEditSchema.Name = "cmdEditSchema"
        Me.cmdEditSchema.PaintBorder = True
        Me.cmdEditSchema.ShowFocus = True
        Me.cmdEditSchema.Size = New System.Drawing.Size(173, 26)
        Me.cmdEditSchema.TabIndex = 1
        Me.cmdEditSchema.Text = "Highlighting bearbeiten"
        Me.cmdEditSchema.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.cmdEditSchema.ToolTip = ""
        Me.cmdEditSchema.UseFixedBackColor = False
        '
        'cmdSearch
        '
        Me.cmdSearch.AllowDrag = False
        Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSearch.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdSearch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdSearch.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.RoundedRectangle
        Me.cmdSearch.ButtonText = "Suchen"
        Me.cmdSearch.Checked = False
        Me.cmdSearch.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Auto17
        Me.cmdSearch.DrawEdge = True
        Me.cmdSearch.FixedBackColor = System.Drawing.SystemColors.Control
        Me.cmdSearch.FixedMStat = IxsaLix.Controls.Constants.MouseState.None
        Me.cmdSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.cmdSearch.GlowEnabled = False
        Me.cmdSearch.Image = Nothing
        Me.cmdSearch.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Center
        Me.cmdSearch.Location = New System.Drawing.Point(741, 57)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.PaintBorder = True
        Me.cmdSearch.ShowFocus = True
        Me.cmdSearch.Size = New System.Drawing.Size(73, 26)
        Me.cmdSearch.TabIndex = 1
        Me.cmdSearch.Text = "Suchen"
        Me.cmdSearch.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.cmdSearch.ToolTip = ""
        Me.cmdSearch.UseFixedBackColor = False
        '
        'txtSearch
        '
        Me.txtSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearch.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearch.Location = New System.Drawing.Point(16, 57)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(610, 26)
        Me.txtSearch.TabIndex = 0
        '
        'cbEnableSchema
        '
        Me.cbEnableSchema.Location = New System.Drawing.Point(537, 13)
        Me.cbEnableSchema.Name = "cbEnableSchema"
        Me.cbEnableSchema.Size = New System.Drawing.Size(99, 25)
        Me.cbEnableSchema.TabIndex = 1
        Me.cbEnableSchema.Text = "Highlighting"
        Me.cbEnableSchema.UseVisualStyleBackColor = True
        '
        'JumpToDescription
        '
        Me.JumpToDescription.Jump = Nothing
        Me.JumpToDescription.Location = New System.Drawing.Point(262, 10)
        Me.JumpToDescription.Margin = New System.Windows.Forms.Padding(0)
        Me.JumpToDescription.Name = "JumpToDescription"
        Me.JumpToDescription.Part = BELTETO.FulltextViewer.JumpControl.Parts.description
        Me.JumpToDescription.Size = New System.Drawing.Size(119, 26)
        Me.JumpToDescription.TabIndex = 5
        Me.JumpToDescription.Text = "Description"
        '
        'JumpToClaim
        '
        Me.JumpToClaim.Jump = Nothing
        Me.JumpToClaim.Location = New System.Drawing.Point(144, 9)
        Me.JumpToClaim.Margin = New System.Windows.Forms.Padding(0)
        Me.JumpToClaim.Name = "JumpToClaim"
        Me.JumpToClaim.Part = BELTETO.FulltextViewer.JumpControl.Parts.claim
        Me.JumpToClaim.Size = New System.Drawing.Size(108, 26)
        Me.JumpToClaim.TabIndex = 4
        Me.JumpToClaim.Text = "Claim"
        '
        'JumpToAbstract
        '
        Me.JumpToAbstract.Jump = Nothing
        Me.JumpToAbstract.Location = New System.Drawing.Point(16, 9)
        Me.JumpToAbstract.Margin = New System.Windows.Forms.Padding(0)
        Me.JumpToAbstract.Name = "JumpToAbstract"
        Me.JumpToAbstract.Part = BELTETO.FulltextViewer.JumpControl.Parts.abstract
        Me.JumpToAbstract.Size = New System.Drawing.Size(118, 26)
        Me.JumpToAbstract.TabIndex = 3
        Me.JumpToAbstract.Text = "Abstract"
        '
        'ShRtfBox1
        '
        Me.ShRtfBox1.AllowDrop = True
        Me.ShRtfBox1.BackColor = System.Drawing.Color.White
        Me.ShRtfBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ShRtfBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShRtfBox1.EnableAutoDragDrop = True
        Me.ShRtfBox1.HighlightingEnabled = True
        Me.ShRtfBox1.Location = New System.Drawing.Point(9, 0)
        Me.ShRtfBox1.Name = "ShRtfBox1"
        Me.ShRtfBox1.ReadOnly = True
        Me.ShRtfBox1.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.ShRtfBox1.Size = New System.Drawing.Size(817, 502)
        Me.ShRtfBox1.TabIndex = 0
        Me.ShRtfBox1.Text = ""
        Me.ShRtfBox1.TextFormattingEnabled = True
        '
        'FulltextDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(826, 606)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "FulltextDialog"
        Me.ShowIcon = False
        Me.Text = "Fulltext view"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.cmdEditSchema, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ShRtfBox1 As BELTETO.TextHighlighting.ShRtfBox
    Friend WithEvents JumpToDescription As BELTETO.FulltextViewer.JumpControl
    Friend WithEvents JumpToClaim As BELTETO.FulltextViewer.JumpControl
    Friend WithEvents JumpToAbstract As BELTETO.FulltextViewer.JumpControl
    Friend WithEvents cbEnableSchema As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents cmdEditSchema As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents lblCurrentHit As LngSelect.LocalisedControls.Label
    Friend WithEvents cbStayFixed As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cmdSearch As LngSelect.LocalisedControls.SipSimpleButton

End Class
