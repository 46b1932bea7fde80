<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.panelOverall = New System.Windows.Forms.TableLayoutPanel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tvOptionPages = New System.Windows.Forms.TreeView()
        Me.lblTitle = New LngSelect.LocalisedControls.Label()
        Me.panelOkCancelCommit = New System.Windows.Forms.FlowLayoutPanel()
        Me.cmdCommit = New LngSelect.LocalisedControls.Button()
        Me.cmdCancel = New LngSelect.LocalisedControls.Button()
        Me.cmdOk = New LngSelect.LocalisedControls.Button()
        Me.panelOverall.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.panelOkCancelCommit.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelOverall
        '
        Me.panelOverall.ColumnCount = 1
        Me.panelOverall.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.panelOverall.Controls.Add(Me.SplitContainer1, 0, 1)
        Me.panelOverall.Controls.Add(Me.lblTitle, 0, 0)
        Me.panelOverall.Controls.Add(Me.panelOkCancelCommit, 0, 2)
        Me.panelOverall.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelOverall.Location = New System.Drawing.Point(0, 0)
        Me.panelOverall.Name = "panelOverall"
        Me.panelOverall.RowCount = 3
        Me.panelOverall.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.panelOverall.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.panelOverall.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.panelOverall.Size = New System.Drawing.Size(856, 562)
        Me.panelOverall.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 63)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvOptionPages)
        Me.SplitContainer1.Size = New System.Drawing.Size(850, 456)
        Me.SplitContainer1.SplitterDistance = 281
        Me.SplitContainer1.SplitterWidth = 5
        Me.SplitContainer1.TabIndex = 0
        '
        'tvOptionPages
        '
        Me.tvOptionPages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvOptionPages.Location = New System.Drawing.Point(0, 0)
        Me.tvOptionPages.Name = "tvOptionPages"
        Me.tvOptionPages.Size = New System.Drawing.Size(281, 456)
        Me.tvOptionPages.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitle.Location = New System.Drawing.Point(3, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(850, 60)
        Me.lblTitle.TabIndex = 1
        Me.lblTitle.Text = "  Options"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panelOkCancelCommit
        '
        Me.panelOkCancelCommit.Controls.Add(Me.cmdCommit)
        Me.panelOkCancelCommit.Controls.Add(Me.cmdCancel)
        Me.panelOkCancelCommit.Controls.Add(Me.cmdOk)
        Me.panelOkCancelCommit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelOkCancelCommit.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.panelOkCancelCommit.Location = New System.Drawing.Point(3, 525)
        Me.panelOkCancelCommit.Name = "panelOkCancelCommit"
        Me.panelOkCancelCommit.Size = New System.Drawing.Size(850, 34)
        Me.panelOkCancelCommit.TabIndex = 2
        '
        'cmdCommit
        '
        Me.cmdCommit.Location = New System.Drawing.Point(739, 3)
        Me.cmdCommit.Name = "cmdCommit"
        Me.cmdCommit.Size = New System.Drawing.Size(108, 23)
        Me.cmdCommit.TabIndex = 0
        Me.cmdCommit.Text = "&Übernehmen"
        Me.cmdCommit.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(625, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(108, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Abbrechen"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(511, 3)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(108, 23)
        Me.cmdOk.TabIndex = 2
        Me.cmdOk.Text = "&OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'OptionDialog
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightGray
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(856, 562)
        Me.Controls.Add(Me.panelOverall)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(697, 500)
        Me.Name = "OptionDialog"
        Me.Text = "OptionDialog"
        Me.panelOverall.ResumeLayout(False)
        Me.panelOverall.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.panelOkCancelCommit.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panelOverall As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lblTitle As LngSelect.LocalisedControls.Label
    Friend WithEvents panelOkCancelCommit As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents cmdCommit As LngSelect.LocalisedControls.Button
    Friend WithEvents cmdCancel As LngSelect.LocalisedControls.Button
    Friend WithEvents cmdOk As LngSelect.LocalisedControls.Button
    Friend WithEvents tvOptionPages As System.Windows.Forms.TreeView
End Class
