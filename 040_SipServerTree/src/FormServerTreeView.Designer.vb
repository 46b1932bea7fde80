<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormServerTreeView
    Inherits IxsaLix.Forms.SipSimpleForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormServerTreeView))
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.btnHelp = New LngSelect.LocalisedControls.ToolStripButtonControl()
        Me.btnShowOnStart = New LngSelect.LocalisedControls.ToolStripButtonControl()
        Me.btnRefresh = New LngSelect.LocalisedControls.ToolStripButtonControl()
        Me.imgTreeImages = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlOkCancel = New System.Windows.Forms.Panel()
        Me.btnOK = New LngSelect.LocalisedControls.ToolStripButtonControl()
        Me.btnCancel = New LngSelect.LocalisedControls.ToolStripButtonControl()
        Me.treeMain = New PublicSegmentTreeView()
        Me.pnlTop.SuspendLayout()
        CType(Me.btnHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnShowOnStart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnRefresh, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlOkCancel.SuspendLayout()
        CType(Me.btnOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.btnHelp)
        Me.pnlTop.Controls.Add(Me.btnShowOnStart)
        Me.pnlTop.Controls.Add(Me.btnRefresh)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(386, 23)
        Me.pnlTop.TabIndex = 5
        '
        'btnHelp
        '
        Me.btnHelp.AllowDrag = False
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnHelp.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.NoEdgeSizeable25
        Me.btnHelp.ButtonText = "?"
        Me.btnHelp.Checked = False
        Me.btnHelp.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.BtnDefault
        Me.btnHelp.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnHelp.DrawEdge = True
        Me.btnHelp.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnHelp.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHelp.ForeColor = System.Drawing.Color.Blue
        Me.btnHelp.GlowEnabled = False
        Me.btnHelp.Image = Nothing
        Me.btnHelp.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.BtnImgAlign_MiddleCenter
        Me.btnHelp.IsForToolStrip = False
        Me.btnHelp.LngId = 0
        Me.btnHelp.Location = New System.Drawing.Point(359, 0)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.PaintBorder = True
        Me.btnHelp.ShowFocus = True
        Me.btnHelp.Size = New System.Drawing.Size(27, 23)
        Me.btnHelp.TabIndex = 3
        Me.btnHelp.Text = "?"
        Me.btnHelp.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.BtnTxtAlign_MiddleLeft
        Me.btnHelp.ToolTip = ""
        Me.btnHelp.UseFixedBackColor = False
        '
        'btnShowOnStart
        '
        Me.btnShowOnStart.AllowDrag = False
        Me.btnShowOnStart.BackColor = System.Drawing.SystemColors.Control
        Me.btnShowOnStart.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnShowOnStart.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.CheckBox
        Me.btnShowOnStart.ButtonText = "Show On Start"
        Me.btnShowOnStart.Checked = False
        Me.btnShowOnStart.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.BtnDefault
        Me.btnShowOnStart.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnShowOnStart.DrawEdge = True
        Me.btnShowOnStart.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnShowOnStart.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnShowOnStart.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShowOnStart.GlowEnabled = False
        Me.btnShowOnStart.Image = Nothing
        Me.btnShowOnStart.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.BtnImgAlign_MiddleCenter
        Me.btnShowOnStart.IsForToolStrip = True
        Me.btnShowOnStart.LngId = 0
        Me.btnShowOnStart.Location = New System.Drawing.Point(117, 0)
        Me.btnShowOnStart.Name = "btnShowOnStart"
        Me.btnShowOnStart.PaintBorder = True
        Me.btnShowOnStart.ShowFocus = True
        Me.btnShowOnStart.Size = New System.Drawing.Size(236, 23)
        Me.btnShowOnStart.TabIndex = 2
        Me.btnShowOnStart.Text = "Show On Start"
        Me.btnShowOnStart.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.BtnTxtAlign_MiddleLeft
        Me.btnShowOnStart.ToolTip = ""
        Me.btnShowOnStart.UseFixedBackColor = False
        '
        'btnRefresh
        '
        Me.btnRefresh.AllowDrag = False
        Me.btnRefresh.BackColor = System.Drawing.SystemColors.Control
        Me.btnRefresh.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnRefresh.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.NoEdgeSizeable25
        Me.btnRefresh.ButtonText = "Refresh"
        Me.btnRefresh.Checked = False
        Me.btnRefresh.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.BtnDefault
        Me.btnRefresh.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnRefresh.DrawEdge = True
        Me.btnRefresh.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnRefresh.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnRefresh.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRefresh.GlowEnabled = False
        Me.btnRefresh.Image = My.Resources.Resources.Refresh
        Me.btnRefresh.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.BtnImgAlign_MiddleCenter
        Me.btnRefresh.IsForToolStrip = True
        Me.btnRefresh.LngId = 0
        Me.btnRefresh.Location = New System.Drawing.Point(0, 0)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.PaintBorder = True
        Me.btnRefresh.ShowFocus = True
        Me.btnRefresh.Size = New System.Drawing.Size(117, 23)
        Me.btnRefresh.TabIndex = 0
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.BtnTxtAlign_MiddleLeft
        Me.btnRefresh.ToolTip = ""
        Me.btnRefresh.UseFixedBackColor = False
        '
        'imgTreeImages
        '
        Me.imgTreeImages.ImageStream = CType(resources.GetObject("imgTreeImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgTreeImages.TransparentColor = System.Drawing.Color.Transparent
        Me.imgTreeImages.Images.SetKeyName(0, "SimpleFolder.png")
        Me.imgTreeImages.Images.SetKeyName(1, "AssignFolder.png")
        Me.imgTreeImages.Images.SetKeyName(2, "DeAssignFolder.png")
        Me.imgTreeImages.Images.SetKeyName(3, "Refresh_20.png")
        Me.imgTreeImages.Images.SetKeyName(4, "DefaultFolder.png")
        Me.imgTreeImages.Images.SetKeyName(5, "FilterFolder.png")
        Me.imgTreeImages.Images.SetKeyName(6, "SearchFolder.png")
        Me.imgTreeImages.Images.SetKeyName(7, "SearchFilterIcon.png")
        Me.imgTreeImages.Images.SetKeyName(8, "FilterStandardIcon.png")
        Me.imgTreeImages.Images.SetKeyName(9, "SearchStandardIcon.png")
        Me.imgTreeImages.Images.SetKeyName(10, "SearchFilterStandardIcon.png")
        '
        'pnlOkCancel
        '
        Me.pnlOkCancel.Controls.Add(Me.btnOK)
        Me.pnlOkCancel.Controls.Add(Me.btnCancel)
        Me.pnlOkCancel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlOkCancel.Location = New System.Drawing.Point(0, 483)
        Me.pnlOkCancel.Name = "pnlOkCancel"
        Me.pnlOkCancel.Size = New System.Drawing.Size(386, 23)
        Me.pnlOkCancel.TabIndex = 7
        Me.pnlOkCancel.Visible = False
        '
        'btnOK
        '
        Me.btnOK.AllowDrag = False
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOK.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.NoEdgeSizeable25
        Me.btnOK.ButtonText = "OK"
        Me.btnOK.Checked = False
        Me.btnOK.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.BtnDefault
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOK.DrawEdge = True
        Me.btnOK.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnOK.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnOK.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.GlowEnabled = False
        Me.btnOK.Image = Nothing
        Me.btnOK.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.BtnImgAlign_MiddleCenter
        Me.btnOK.IsForToolStrip = True
        Me.btnOK.LngId = 0
        Me.btnOK.Location = New System.Drawing.Point(269, 0)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.PaintBorder = True
        Me.btnOK.ShowFocus = True
        Me.btnOK.Size = New System.Drawing.Size(117, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.BtnTxtAlign_MiddleLeft
        Me.btnOK.ToolTip = ""
        Me.btnOK.UseFixedBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.AllowDrag = False
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnCancel.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.NoEdgeSizeable25
        Me.btnCancel.ButtonText = "Cancel"
        Me.btnCancel.Checked = False
        Me.btnCancel.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.BtnDefault
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnCancel.DrawEdge = True
        Me.btnCancel.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.GlowEnabled = False
        Me.btnCancel.Image = Nothing
        Me.btnCancel.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.BtnImgAlign_MiddleCenter
        Me.btnCancel.IsForToolStrip = True
        Me.btnCancel.LngId = 0
        Me.btnCancel.Location = New System.Drawing.Point(0, 0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.PaintBorder = True
        Me.btnCancel.ShowFocus = True
        Me.btnCancel.Size = New System.Drawing.Size(117, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.BtnTxtAlign_MiddleLeft
        Me.btnCancel.ToolTip = ""
        Me.btnCancel.UseFixedBackColor = False
        '
        'treeMain
        '
        Me.treeMain.AllowDrop = True
        Me.treeMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeMain.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawAll
        Me.treeMain.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.treeMain.HideSelection = False
        Me.treeMain.ImageIndex = 0
        Me.treeMain.ImageList = Me.imgTreeImages
        Me.treeMain.IsSelection = False
        Me.treeMain.ItemHeight = 20
        Me.treeMain.Location = New System.Drawing.Point(0, 23)
        Me.treeMain.Name = "treeMain"
        Me.treeMain.SelectedImageIndex = 0
        Me.treeMain.SelectedNode = Nothing
        Me.treeMain.Size = New System.Drawing.Size(386, 460)
        Me.treeMain.TabIndex = 6
        '
        'FormServerTreeView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(386, 506)
        Me.Controls.Add(Me.treeMain)
        Me.Controls.Add(Me.pnlOkCancel)
        Me.Controls.Add(Me.pnlTop)
        Me.DoNotUnloadOnClose = True
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormServerTreeView"
        Me.Text = "Public Segments"
        Me.pnlTop.ResumeLayout(False)
        CType(Me.btnHelp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnShowOnStart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnRefresh, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlOkCancel.ResumeLayout(False)
        CType(Me.btnOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents btnRefresh As LngSelect.LocalisedControls.ToolStripButtonControl
    Friend WithEvents treeMain As SipServerTree.PublicSegmentTreeView
    Friend WithEvents imgTreeImages As System.Windows.Forms.ImageList
    Friend WithEvents btnShowOnStart As LngSelect.LocalisedControls.ToolStripButtonControl
    Friend WithEvents pnlOkCancel As System.Windows.Forms.Panel
    Friend WithEvents btnOK As LngSelect.LocalisedControls.ToolStripButtonControl
    Friend WithEvents btnCancel As LngSelect.LocalisedControls.ToolStripButtonControl
    Friend WithEvents btnHelp As LngSelect.LocalisedControls.ToolStripButtonControl
End Class
