<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoApplicantClassificationDialog
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.LblProgressInfo2 = New LngSelect.LocalisedControls.Label()
        Me.LblProgressInfo1 = New LngSelect.LocalisedControls.Label()
        Me.PbRelationProg = New System.Windows.Forms.ProgressBar()
        Me.CmdStart = New LngSelect.LocalisedControls.Button()
        Me.GbReplace = New LngSelect.LocalisedControls.GroupBox()
        Me.CbLoadReplaceEng = New LngSelect.LocalisedControls.CheckBox()
        Me.CbReplaceSpecialChars = New LngSelect.LocalisedControls.CheckBox()
        Me.GBscore = New LngSelect.LocalisedControls.GroupBox()
        Me.TBscore = New System.Windows.Forms.TrackBar()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.GbTermChanges = New LngSelect.LocalisedControls.GroupBox()
        Me.TvTermChanges = New System.Windows.Forms.TreeView()
        Me.CmdCommit = New LngSelect.LocalisedControls.Button()
        Me.CmdCancel = New LngSelect.LocalisedControls.Button()
        Me.GbReplace.SuspendLayout()
        Me.GBscore.SuspendLayout()
        CType(Me.TBscore, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GbTermChanges.SuspendLayout()
        Me.SuspendLayout()
        '
        'LblProgressInfo2
        '
        Me.LblProgressInfo2.AutoSize = True
        Me.LblProgressInfo2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblProgressInfo2.ForeColor = System.Drawing.Color.Red
        Me.LblProgressInfo2.Location = New System.Drawing.Point(14, 276)
        Me.LblProgressInfo2.Name = "LblProgressInfo2"
        Me.LblProgressInfo2.Size = New System.Drawing.Size(103, 13)
        Me.LblProgressInfo2.TabIndex = 27
        Me.LblProgressInfo2.Text = "LblProgressInfo2"
        '
        'LblProgressInfo1
        '
        Me.LblProgressInfo1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblProgressInfo1.Location = New System.Drawing.Point(14, 160)
        Me.LblProgressInfo1.Name = "LblProgressInfo1"
        Me.LblProgressInfo1.Size = New System.Drawing.Size(362, 116)
        Me.LblProgressInfo1.TabIndex = 26
        Me.LblProgressInfo1.Text = "LblProgressInfo1"
        '
        'PbRelationProg
        '
        Me.PbRelationProg.Location = New System.Drawing.Point(14, 292)
        Me.PbRelationProg.Name = "PbRelationProg"
        Me.PbRelationProg.Size = New System.Drawing.Size(362, 23)
        Me.PbRelationProg.TabIndex = 25
        '
        'CmdStart
        '
        Me.CmdStart.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdStart.Location = New System.Drawing.Point(14, 321)
        Me.CmdStart.Name = "CmdStart"
        Me.CmdStart.Size = New System.Drawing.Size(362, 23)
        Me.CmdStart.TabIndex = 24
        Me.CmdStart.LngId = 2285
        Me.CmdStart.UseVisualStyleBackColor = True
        '
        'GbReplace
        '
        Me.GbReplace.Controls.Add(Me.CbLoadReplaceEng)
        Me.GbReplace.Controls.Add(Me.CbReplaceSpecialChars)
        Me.GbReplace.Location = New System.Drawing.Point(14, 87)
        Me.GbReplace.Name = "GbReplace"
        Me.GbReplace.Size = New System.Drawing.Size(362, 70)
        Me.GbReplace.TabIndex = 23
        Me.GbReplace.TabStop = False
        Me.GbReplace.LngId = 2282
        '
        'CbLoadReplaceEng
        '
        Me.CbLoadReplaceEng.AutoSize = True
        Me.CbLoadReplaceEng.Checked = True
        Me.CbLoadReplaceEng.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CbLoadReplaceEng.Location = New System.Drawing.Point(10, 43)
        Me.CbLoadReplaceEng.Name = "CbLoadReplaceEng"
        Me.CbLoadReplaceEng.Size = New System.Drawing.Size(54, 17)
        Me.CbLoadReplaceEng.TabIndex = 16
        Me.CbLoadReplaceEng.LngId = 2284
        Me.CbLoadReplaceEng.UseVisualStyleBackColor = True
        '
        'CbReplaceSpecialChars
        '
        Me.CbReplaceSpecialChars.AutoSize = True
        Me.CbReplaceSpecialChars.Checked = True
        Me.CbReplaceSpecialChars.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CbReplaceSpecialChars.Location = New System.Drawing.Point(10, 19)
        Me.CbReplaceSpecialChars.Name = "CbReplaceSpecialChars"
        Me.CbReplaceSpecialChars.Size = New System.Drawing.Size(54, 17)
        Me.CbReplaceSpecialChars.TabIndex = 15
        Me.CbReplaceSpecialChars.LngId = 2283
        Me.CbReplaceSpecialChars.UseVisualStyleBackColor = True
        '
        'GBscore
        '
        Me.GBscore.Controls.Add(Me.TBscore)
        Me.GBscore.Location = New System.Drawing.Point(14, 12)
        Me.GBscore.Name = "GBscore"
        Me.GBscore.Size = New System.Drawing.Size(362, 69)
        Me.GBscore.TabIndex = 22
        Me.GBscore.TabStop = False
        Me.GBscore.Text = "GbScore"
        '
        'TBscore
        '
        Me.TBscore.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TBscore.Location = New System.Drawing.Point(3, 17)
        Me.TBscore.Maximum = 100
        Me.TBscore.Name = "TBscore"
        Me.TBscore.Size = New System.Drawing.Size(356, 49)
        Me.TBscore.TabIndex = 13
        Me.TBscore.TickStyle = System.Windows.Forms.TickStyle.Both
        '
        'GbTermChanges
        '
        Me.GbTermChanges.Controls.Add(Me.TvTermChanges)
        Me.GbTermChanges.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GbTermChanges.Location = New System.Drawing.Point(383, 12)
        Me.GbTermChanges.Name = "GbTermChanges"
        Me.GbTermChanges.Size = New System.Drawing.Size(419, 361)
        Me.GbTermChanges.TabIndex = 29
        Me.GbTermChanges.TabStop = False
        Me.GbTermChanges.Text = "New Relations"
        '
        'TvTermChanges
        '
        Me.TvTermChanges.AllowDrop = True
        Me.TvTermChanges.CheckBoxes = True
        Me.TvTermChanges.LabelEdit = True
        Me.TvTermChanges.Location = New System.Drawing.Point(7, 19)
        Me.TvTermChanges.Name = "TvTermChanges"
        Me.TvTermChanges.Size = New System.Drawing.Size(404, 336)
        Me.TvTermChanges.TabIndex = 2
        '
        'CmdCommit
        '
        Me.CmdCommit.Enabled = False
        Me.CmdCommit.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCommit.Location = New System.Drawing.Point(14, 350)
        Me.CmdCommit.Name = "CmdCommit"
        Me.CmdCommit.Size = New System.Drawing.Size(220, 23)
        Me.CmdCommit.TabIndex = 30
        Me.CmdCommit.LngId = 2362
        Me.CmdCommit.UseVisualStyleBackColor = True
        '
        'CmdCancel
        '
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdCancel.Enabled = False
        Me.CmdCancel.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCancel.Location = New System.Drawing.Point(241, 350)
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.Size = New System.Drawing.Size(134, 23)
        Me.CmdCancel.TabIndex = 31
        Me.CmdCancel.LngId = 2361
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'AutoApplicantClassificationDialog
        '
        Me.AcceptButton = Me.CmdStart
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CmdCancel
        Me.ClientSize = New System.Drawing.Size(815, 385)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdCommit)
        Me.Controls.Add(Me.GbTermChanges)
        Me.Controls.Add(Me.LblProgressInfo2)
        Me.Controls.Add(Me.LblProgressInfo1)
        Me.Controls.Add(Me.PbRelationProg)
        Me.Controls.Add(Me.CmdStart)
        Me.Controls.Add(Me.GbReplace)
        Me.Controls.Add(Me.GBscore)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AutoApplicantClassificationDialog"
        Me.Text = "AutoApp"
        Me.GbReplace.ResumeLayout(False)
        Me.GbReplace.PerformLayout()
        Me.GBscore.ResumeLayout(False)
        Me.GBscore.PerformLayout()
        CType(Me.TBscore, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GbTermChanges.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LblProgressInfo2 As LngSelect.LocalisedControls.Label
    Friend WithEvents LblProgressInfo1 As LngSelect.LocalisedControls.Label
    Friend WithEvents PbRelationProg As System.Windows.Forms.ProgressBar
    Friend WithEvents CmdStart As LngSelect.LocalisedControls.Button
    Friend WithEvents GbReplace As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents CbLoadReplaceEng As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents CbReplaceSpecialChars As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents GBscore As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents TBscore As System.Windows.Forms.TrackBar
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents GbTermChanges As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents TvTermChanges As System.Windows.Forms.TreeView
    Friend WithEvents CmdCommit As LngSelect.LocalisedControls.Button
    Friend WithEvents CmdCancel As LngSelect.LocalisedControls.Button
End Class
