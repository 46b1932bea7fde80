Namespace GUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fDwnldOverview
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fDwnldOverview))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.lblPgs = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblDcs = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblOpsResponse = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.menView = New System.Windows.Forms.ToolStripDropDownButton
        Me.menAutoRemSuccess = New System.Windows.Forms.ToolStripMenuItem
        Me.menAutoRemCanceled = New System.Windows.Forms.ToolStripMenuItem
        Me.menAutoRemFailed = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.menAutoSort = New System.Windows.Forms.ToolStripMenuItem
        Me.menControl = New System.Windows.Forms.ToolStripDropDownButton
        Me.menPause = New System.Windows.Forms.ToolStripMenuItem
        Me.menContinue = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.menStop = New System.Windows.Forms.ToolStripMenuItem
        Me.menRetry = New System.Windows.Forms.ToolStripDropDownButton
        Me.menRetryFailed = New System.Windows.Forms.ToolStripMenuItem
        Me.menRetryFailedSelected = New System.Windows.Forms.ToolStripMenuItem
        Me.menOptions = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.menCopy = New System.Windows.Forms.ToolStripDropDownButton
        Me.menCopyAll = New System.Windows.Forms.ToolStripMenuItem
        Me.menCopySelected = New System.Windows.Forms.ToolStripMenuItem
        Me.menCopyFailed = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonExit = New System.Windows.Forms.ToolStripButton
        Me.cmList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.prgAllDocs = New QualeVo.common.SipProgressBarExt
        Me.lvPatents = New DwnldListView
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StatusStrip1.AutoSize = False
        Me.StatusStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblPgs, Me.lblDcs, Me.lblOpsResponse, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 390)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(694, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblPgs
        '
        Me.lblPgs.AutoSize = False
        Me.lblPgs.Name = "lblPgs"
        Me.lblPgs.Size = New System.Drawing.Size(160, 17)
        Me.lblPgs.Text = "Page Load: 0"
        '
        'lblDcs
        '
        Me.lblDcs.AutoSize = False
        Me.lblDcs.Name = "lblDcs"
        Me.lblDcs.Size = New System.Drawing.Size(160, 17)
        Me.lblDcs.Text = "Documents: 0/0"
        '
        'lblOpsResponse
        '
        Me.lblOpsResponse.Name = "lblOpsResponse"
        Me.lblOpsResponse.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AutoSize = False
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(200, 17)
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menView, Me.menControl, Me.menRetry, Me.menOptions, Me.ToolStripSeparator4, Me.menCopy, Me.ToolStripSeparator3, Me.ToolStripButtonExit})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(695, 25)
        Me.ToolStrip1.TabIndex = 5
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'menView
        '
        Me.menView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.menView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menAutoRemSuccess, Me.menAutoRemCanceled, Me.menAutoRemFailed, Me.ToolStripSeparator2, Me.menAutoSort})
        Me.menView.Image = CType(resources.GetObject("menView.Image"), System.Drawing.Image)
        Me.menView.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.menView.Name = "menView"
        Me.menView.Size = New System.Drawing.Size(45, 22)
        Me.menView.Text = "View"
        Me.menView.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
        '
        'menAutoRemSuccess
        '
        Me.menAutoRemSuccess.Name = "menAutoRemSuccess"
        Me.menAutoRemSuccess.Size = New System.Drawing.Size(175, 22)
        Me.menAutoRemSuccess.Text = "Remove Successful"
        '
        'menAutoRemCanceled
        '
        Me.menAutoRemCanceled.Name = "menAutoRemCanceled"
        Me.menAutoRemCanceled.Size = New System.Drawing.Size(175, 22)
        Me.menAutoRemCanceled.Text = "Remove Canceled"
        '
        'menAutoRemFailed
        '
        Me.menAutoRemFailed.Name = "menAutoRemFailed"
        Me.menAutoRemFailed.Size = New System.Drawing.Size(175, 22)
        Me.menAutoRemFailed.Text = "Remove Failed"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(172, 6)
        '
        'menAutoSort
        '
        Me.menAutoSort.Name = "menAutoSort"
        Me.menAutoSort.Size = New System.Drawing.Size(175, 22)
        Me.menAutoSort.Text = "Auto Sort"
        '
        'menControl
        '
        Me.menControl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.menControl.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menPause, Me.menContinue, Me.ToolStripSeparator1, Me.menStop})
        Me.menControl.Image = CType(resources.GetObject("menControl.Image"), System.Drawing.Image)
        Me.menControl.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.menControl.Name = "menControl"
        Me.menControl.Size = New System.Drawing.Size(60, 22)
        Me.menControl.Text = "Control"
        '
        'menPause
        '
        Me.menPause.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.menPause.Name = "menPause"
        Me.menPause.Size = New System.Drawing.Size(123, 22)
        Me.menPause.Text = "Pause"
        '
        'menContinue
        '
        Me.menContinue.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.menContinue.Name = "menContinue"
        Me.menContinue.Size = New System.Drawing.Size(123, 22)
        Me.menContinue.Text = "Continue"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(120, 6)
        '
        'menStop
        '
        Me.menStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.menStop.Name = "menStop"
        Me.menStop.Size = New System.Drawing.Size(123, 22)
        Me.menStop.Text = "Stop"
        '
        'menRetry
        '
        Me.menRetry.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.menRetry.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menRetryFailed, Me.menRetryFailedSelected})
        Me.menRetry.Image = CType(resources.GetObject("menRetry.Image"), System.Drawing.Image)
        Me.menRetry.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.menRetry.Name = "menRetry"
        Me.menRetry.Size = New System.Drawing.Size(47, 22)
        Me.menRetry.Text = "Retry"
        '
        'menRetryFailed
        '
        Me.menRetryFailed.Name = "menRetryFailed"
        Me.menRetryFailed.Size = New System.Drawing.Size(148, 22)
        Me.menRetryFailed.Text = "Retry Failed"
        '
        'menRetryFailedSelected
        '
        Me.menRetryFailedSelected.Name = "menRetryFailedSelected"
        Me.menRetryFailedSelected.Size = New System.Drawing.Size(148, 22)
        Me.menRetryFailedSelected.Text = "Retry Selected"
        '
        'menOptions
        '
        Me.menOptions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.menOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3})
        Me.menOptions.Image = CType(resources.GetObject("menOptions.Image"), System.Drawing.Image)
        Me.menOptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.menOptions.Name = "menOptions"
        Me.menOptions.Size = New System.Drawing.Size(62, 22)
        Me.menOptions.Text = "Options"
        Me.menOptions.Visible = False
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Checked = True
        Me.ToolStripMenuItem1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItem1.Text = "Server One"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Checked = True
        Me.ToolStripMenuItem2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItem2.Text = "Server Two"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Checked = True
        Me.ToolStripMenuItem3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(142, 22)
        Me.ToolStripMenuItem3.Text = "Image Server"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'menCopy
        '
        Me.menCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.menCopy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menCopyAll, Me.menCopySelected, Me.menCopyFailed})
        Me.menCopy.Image = CType(resources.GetObject("menCopy.Image"), System.Drawing.Image)
        Me.menCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.menCopy.Name = "menCopy"
        Me.menCopy.Size = New System.Drawing.Size(48, 22)
        Me.menCopy.Text = "Copy"
        '
        'menCopyAll
        '
        Me.menCopyAll.Name = "menCopyAll"
        Me.menCopyAll.Size = New System.Drawing.Size(149, 22)
        Me.menCopyAll.Text = "Copy All"
        '
        'menCopySelected
        '
        Me.menCopySelected.Name = "menCopySelected"
        Me.menCopySelected.Size = New System.Drawing.Size(149, 22)
        Me.menCopySelected.Text = "Copy Selected"
        '
        'menCopyFailed
        '
        Me.menCopyFailed.Name = "menCopyFailed"
        Me.menCopyFailed.Size = New System.Drawing.Size(149, 22)
        Me.menCopyFailed.Text = "Copy Failed"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonExit
        '
        Me.ToolStripButtonExit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonExit.Image = CType(resources.GetObject("ToolStripButtonExit.Image"), System.Drawing.Image)
        Me.ToolStripButtonExit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonExit.Name = "ToolStripButtonExit"
        Me.ToolStripButtonExit.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripButtonExit.Text = "Exit"
        '
        'cmList
        '
        Me.cmList.Name = "cmList"
        Me.cmList.Size = New System.Drawing.Size(61, 4)
        '
        'prgAllDocs
        '
        Me.prgAllDocs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prgAllDocs.Location = New System.Drawing.Point(3, 360)
        Me.prgAllDocs.Name = "prgAllDocs"
        Me.prgAllDocs.Size = New System.Drawing.Size(689, 27)
        Me.prgAllDocs.TabIndex = 10
        '
        'lvPatents
        '
        Me.lvPatents.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvPatents.autoSort = True
        Me.lvPatents.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvPatents.ContextMenuStrip = Me.cmList
        Me.lvPatents.FullRowSelect = True
        Me.lvPatents.headerSort = True
        Me.lvPatents.inUpdate = False
        Me.lvPatents.Location = New System.Drawing.Point(3, 28)
        Me.lvPatents.Name = "lvPatents"
        Me.lvPatents.Size = New System.Drawing.Size(689, 326)
        Me.lvPatents.sizeLastColumnMax = True
        Me.lvPatents.sortByTags = True
        Me.lvPatents.TabIndex = 9
        Me.lvPatents.UseCompatibleStateImageBehavior = False
        Me.lvPatents.View = System.Windows.Forms.View.Details
        '
        'fDwnldOverview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(695, 412)
        Me.Controls.Add(Me.prgAllDocs)
        Me.Controls.Add(Me.lvPatents)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fDwnldOverview"
        Me.Text = "Image Download - Belteto GmbH"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblDcs As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblOpsResponse As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblPgs As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lvPatents As DwnldListView
    Friend WithEvents prgAllDocs As QualeVo.common.SipProgressBarExt
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents menOptions As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menView As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents menAutoSort As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menControl As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents menPause As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menContinue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menStop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menRetry As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents menCopy As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents menCopyAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menCopySelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menCopyFailed As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menRetryFailed As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menRetryFailedSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menAutoRemSuccess As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menAutoRemCanceled As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menAutoRemFailed As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmList As System.Windows.Forms.ContextMenuStrip
End Class
End Namespace
