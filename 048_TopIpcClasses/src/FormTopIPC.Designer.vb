<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTopIpc
    Inherits IxsaLix.Forms.SipSimpleForm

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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTopIpc))
        Me.btnCancel = New LngSelect.LocalisedControls.SipSimpleButton
        Me.lblStat = New LngSelect.LocalisedControls.Label
        Me.btnOk = New LngSelect.LocalisedControls.SipSimpleButton
        Me.ipcTree = New System.Windows.Forms.TreeView
        Me.btnClear = New LngSelect.LocalisedControls.SipSimpleButton
        Me.chkSmart = New LngSelect.LocalisedControls.CheckBox
        Me.chkIpc = New LngSelect.LocalisedControls.CheckBox
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.cmdShowInTree = New LngSelect.LocalisedControls.SipSimpleButton
        Me.cmdLstAddToSearch = New LngSelect.LocalisedControls.SipSimpleButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lstTopIpc = New IxsaLix.Controls.SipExtendedView
        Me.progressbar = New IxsaLix.Controls.SipProgressBar
        Me.lblLoading = New LngSelect.LocalisedControls.Label
        Me.btnExcelExport = New LngSelect.LocalisedControls.SipSimpleButton
        Me.cmbTop = New System.Windows.Forms.ComboBox
        Me.cmdChange = New LngSelect.LocalisedControls.SipSimpleButton
        Me.chkUseLvl = New LngSelect.LocalisedControls.CheckBox
        Me.cmbIpcLvl = New System.Windows.Forms.ComboBox
        Me.btnHelp = New LngSelect.LocalisedControls.SipSimpleButton
        Me.chkCpc = New LngSelect.LocalisedControls.CheckBox
        Me.chkEcla = New LngSelect.LocalisedControls.CheckBox
        Me.chkIco = New LngSelect.LocalisedControls.CheckBox
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnClear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.cmdShowInTree, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdLstAddToSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.lstTopIpc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnExcelExport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdChange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.AllowDrag = False
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnCancel.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.SipDefaultButton
        Me.btnCancel.ButtonText = "1999"
        Me.btnCancel.Checked = False
        Me.btnCancel.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.SipRoyal
        Me.btnCancel.DrawEdge = True
        Me.btnCancel.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnCancel.FixedMStat = IxsaLix.Controls.Constants.MouseState.SipMSNormal
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.GlowEnabled = False
        Me.btnCancel.Image = Nothing
        Me.btnCancel.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.sipCenter
        Me.btnCancel.LngId = 1999
        Me.btnCancel.Location = New System.Drawing.Point(662, 338)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.PaintBorder = True
        Me.btnCancel.ShowFocus = True
        Me.btnCancel.Size = New System.Drawing.Size(132, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Schließen"
        Me.btnCancel.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.sipCenter
        Me.btnCancel.ToolTip = ""
        Me.btnCancel.UseFixedBackColor = False
        '
        'lblStat
        '
        Me.lblStat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStat.AutoSize = True
        Me.lblStat.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.lblStat.LngId = 0
        Me.lblStat.Location = New System.Drawing.Point(9, 321)
        Me.lblStat.Name = "lblStat"
        Me.lblStat.Size = New System.Drawing.Size(0, 13)
        Me.lblStat.TabIndex = 14
        '
        'btnOk
        '
        Me.btnOk.AllowDrag = False
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.BackColor = System.Drawing.Color.Transparent
        Me.btnOk.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOk.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.SipDefaultButton
        Me.btnOk.ButtonText = "2631"
        Me.btnOk.Checked = False
        Me.btnOk.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.SipRoyal
        Me.btnOk.DrawEdge = True
        Me.btnOk.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnOk.FixedMStat = IxsaLix.Controls.Constants.MouseState.SipMSNormal
        Me.btnOk.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOk.GlowEnabled = False
        Me.btnOk.Image = Nothing
        Me.btnOk.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.sipCenter
        Me.btnOk.LngId = 2631
        Me.btnOk.Location = New System.Drawing.Point(491, 338)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.PaintBorder = True
        Me.btnOk.ShowFocus = True
        Me.btnOk.Size = New System.Drawing.Size(165, 23)
        Me.btnOk.TabIndex = 13
        Me.btnOk.Text = "Zur Suche hinzufügen"
        Me.btnOk.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.sipCenter
        Me.btnOk.ToolTip = ""
        Me.btnOk.UseFixedBackColor = False
        '
        'ipcTree
        '
        Me.ipcTree.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ipcTree.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ipcTree.CheckBoxes = True
        Me.ipcTree.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.ipcTree.ItemHeight = 20
        Me.ipcTree.Location = New System.Drawing.Point(12, 49)
        Me.ipcTree.Name = "ipcTree"
        Me.ipcTree.Size = New System.Drawing.Size(782, 254)
        Me.ipcTree.TabIndex = 12
        '
        'btnClear
        '
        Me.btnClear.AllowDrag = False
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.BackColor = System.Drawing.Color.Transparent
        Me.btnClear.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnClear.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.SipDefaultButton
        Me.btnClear.ButtonText = "270"
        Me.btnClear.Checked = False
        Me.btnClear.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.SipRoyal
        Me.btnClear.DrawEdge = True
        Me.btnClear.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnClear.FixedMStat = IxsaLix.Controls.Constants.MouseState.SipMSNormal
        Me.btnClear.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClear.GlowEnabled = False
        Me.btnClear.Image = Nothing
        Me.btnClear.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.sipCenter
        Me.btnClear.LngId = 270
        Me.btnClear.Location = New System.Drawing.Point(708, 20)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.PaintBorder = True
        Me.btnClear.ShowFocus = True
        Me.btnClear.Size = New System.Drawing.Size(87, 23)
        Me.btnClear.TabIndex = 11
        Me.btnClear.Text = "Leeren"
        Me.btnClear.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.sipCenter
        Me.btnClear.ToolTip = ""
        Me.btnClear.UseFixedBackColor = False
        '
        'chkSmart
        '
        Me.chkSmart.AutoSize = True
        Me.chkSmart.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkSmart.LngId = 1751
        Me.chkSmart.Location = New System.Drawing.Point(12, 7)
        Me.chkSmart.Name = "chkSmart"
        Me.chkSmart.Size = New System.Drawing.Size(103, 18)
        Me.chkSmart.TabIndex = 8
        Me.chkSmart.Text = "smart select"
        Me.chkSmart.UseVisualStyleBackColor = True
        '
        'chkIpc
        '
        Me.chkIpc.AutoSize = True
        Me.chkIpc.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkIpc.LngId = 1771
        Me.chkIpc.Location = New System.Drawing.Point(12, 29)
        Me.chkIpc.Name = "chkIpc"
        Me.chkIpc.Size = New System.Drawing.Size(48, 18)
        Me.chkIpc.TabIndex = 17
        Me.chkIpc.Text = "IPC"
        Me.chkIpc.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.Gray
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmdShowInTree)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmdLstAddToSearch)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Panel1MinSize = 130
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnExcelExport)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmbTop)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmdChange)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkUseLvl)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmbIpcLvl)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnHelp)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkCpc)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkEcla)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkIco)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblStat)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ipcTree)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkIpc)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkSmart)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnCancel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnClear)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnOk)
        Me.SplitContainer1.Panel2MinSize = 275
        Me.SplitContainer1.Size = New System.Drawing.Size(808, 646)
        Me.SplitContainer1.SplitterDistance = 270
        Me.SplitContainer1.TabIndex = 19
        '
        'cmdShowInTree
        '
        Me.cmdShowInTree.AllowDrag = False
        Me.cmdShowInTree.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdShowInTree.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdShowInTree.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdShowInTree.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.SipDefaultButton
        Me.cmdShowInTree.ButtonText = ""
        Me.cmdShowInTree.Checked = False
        Me.cmdShowInTree.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.SipRoyal
        Me.cmdShowInTree.DrawEdge = True
        Me.cmdShowInTree.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdShowInTree.FixedMStat = IxsaLix.Controls.Constants.MouseState.SipMSNormal
        Me.cmdShowInTree.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmdShowInTree.GlowEnabled = False
        Me.cmdShowInTree.Image = Nothing
        Me.cmdShowInTree.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.sipCenter
        Me.cmdShowInTree.LngId = 2856
        Me.cmdShowInTree.Location = New System.Drawing.Point(397, 243)
        Me.cmdShowInTree.Name = "cmdShowInTree"
        Me.cmdShowInTree.PaintBorder = True
        Me.cmdShowInTree.ShowFocus = True
        Me.cmdShowInTree.Size = New System.Drawing.Size(200, 23)
        Me.cmdShowInTree.TabIndex = 2
        Me.cmdShowInTree.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.sipCenter
        Me.cmdShowInTree.ToolTip = ""
        Me.cmdShowInTree.UseFixedBackColor = False
        '
        'cmdLstAddToSearch
        '
        Me.cmdLstAddToSearch.AllowDrag = False
        Me.cmdLstAddToSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdLstAddToSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdLstAddToSearch.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdLstAddToSearch.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.SipDefaultButton
        Me.cmdLstAddToSearch.ButtonText = ""
        Me.cmdLstAddToSearch.Checked = False
        Me.cmdLstAddToSearch.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.SipRoyal
        Me.cmdLstAddToSearch.DrawEdge = True
        Me.cmdLstAddToSearch.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdLstAddToSearch.FixedMStat = IxsaLix.Controls.Constants.MouseState.SipMSNormal
        Me.cmdLstAddToSearch.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmdLstAddToSearch.GlowEnabled = False
        Me.cmdLstAddToSearch.Image = Nothing
        Me.cmdLstAddToSearch.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.sipCenter
        Me.cmdLstAddToSearch.LngId = 2631
        Me.cmdLstAddToSearch.Location = New System.Drawing.Point(603, 243)
        Me.cmdLstAddToSearch.Name = "cmdLstAddToSearch"
        Me.cmdLstAddToSearch.PaintBorder = True
        Me.cmdLstAddToSearch.ShowFocus = True
        Me.cmdLstAddToSearch.Size = New System.Drawing.Size(200, 23)
        Me.cmdLstAddToSearch.TabIndex = 1
        Me.cmdLstAddToSearch.Text = "Zur Suche hinzufügen"
        Me.cmdLstAddToSearch.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.sipCenter
        Me.cmdLstAddToSearch.ToolTip = ""
        Me.cmdLstAddToSearch.UseFixedBackColor = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.lstTopIpc)
        Me.Panel1.Controls.Add(Me.progressbar)
        Me.Panel1.Controls.Add(Me.lblLoading)
        Me.Panel1.Location = New System.Drawing.Point(-1, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(808, 234)
        Me.Panel1.TabIndex = 27
        '
        'lstTopIpc
        '
        Me.lstTopIpc.AllowUserToAddRows = False
        Me.lstTopIpc.AllowUserToDeleteRows = False
        Me.lstTopIpc.AllowUserToResizeRows = False
        Me.lstTopIpc.AutoResizeCols = True
        Me.lstTopIpc.BackgroundColor = System.Drawing.Color.White
        Me.lstTopIpc.BorderColor = System.Drawing.Color.Gray
        Me.lstTopIpc.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstTopIpc.ColorGradientSelection = True
        Me.lstTopIpc.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstTopIpc.DefaultCellStyle = DataGridViewCellStyle1
        Me.lstTopIpc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstTopIpc.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstTopIpc.GridColor = System.Drawing.Color.White
        Me.lstTopIpc.Location = New System.Drawing.Point(0, 0)
        Me.lstTopIpc.Name = "lstTopIpc"
        Me.lstTopIpc.ResizeColumn = -1
        Me.lstTopIpc.RowHeadersVisible = False
        Me.lstTopIpc.RowHeight = 20
        Me.lstTopIpc.ScrollPosition = 0
        Me.lstTopIpc.SelectedKeys = CType(resources.GetObject("lstTopIpc.SelectedKeys"), System.Collections.ArrayList)
        Me.lstTopIpc.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstTopIpc.ShowSubText = False
        Me.lstTopIpc.Size = New System.Drawing.Size(808, 234)
        Me.lstTopIpc.SubTextEndColumn = CType(0, Long)
        Me.lstTopIpc.SubTextHeight = 0
        Me.lstTopIpc.SubTextMultiline = False
        Me.lstTopIpc.SubTextPositionY = 0
        Me.lstTopIpc.SubTextStartColumn = CType(0, Long)
        Me.lstTopIpc.TabIndex = 0
        Me.lstTopIpc.VariantRowMarking = False
        '
        'progressbar
        '
        Me.progressbar.GrayPercent = 100
        Me.progressbar.GreenPercent = 50
        Me.progressbar.Location = New System.Drawing.Point(461, 3)
        Me.progressbar.Name = "progressbar"
        Me.progressbar.OneStepTimeMS = 0
        Me.progressbar.RedPercent = 0
        Me.progressbar.Size = New System.Drawing.Size(303, 24)
        Me.progressbar.TabIndex = 29
        Me.progressbar.Visible = False
        '
        'lblLoading
        '
        Me.lblLoading.AutoSize = True
        Me.lblLoading.BackColor = System.Drawing.Color.White
        Me.lblLoading.Font = New System.Drawing.Font("Verdana", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoading.LngId = 2358
        Me.lblLoading.Location = New System.Drawing.Point(592, 32)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = New System.Drawing.Size(156, 25)
        Me.lblLoading.TabIndex = 28
        Me.lblLoading.Text = "Lade Daten .."
        Me.lblLoading.Visible = False
        '
        'btnExcelExport
        '
        Me.btnExcelExport.AllowDrag = False
        Me.btnExcelExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExcelExport.BackColor = System.Drawing.Color.Transparent
        Me.btnExcelExport.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnExcelExport.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.SipDefaultButton
        Me.btnExcelExport.ButtonText = "1999"
        Me.btnExcelExport.Checked = False
        Me.btnExcelExport.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.SipRoyal
        Me.btnExcelExport.DrawEdge = True
        Me.btnExcelExport.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnExcelExport.FixedMStat = IxsaLix.Controls.Constants.MouseState.SipMSNormal
        Me.btnExcelExport.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExcelExport.GlowEnabled = False
        Me.btnExcelExport.Image = Nothing
        Me.btnExcelExport.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.sipCenter
        Me.btnExcelExport.LngId = 0
        Me.btnExcelExport.Location = New System.Drawing.Point(662, 309)
        Me.btnExcelExport.Name = "btnExcelExport"
        Me.btnExcelExport.PaintBorder = True
        Me.btnExcelExport.ShowFocus = True
        Me.btnExcelExport.Size = New System.Drawing.Size(132, 23)
        Me.btnExcelExport.TabIndex = 16
        Me.btnExcelExport.Text = "Excel Export"
        Me.btnExcelExport.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.sipCenter
        Me.btnExcelExport.ToolTip = ""
        Me.btnExcelExport.UseFixedBackColor = False
        '
        'cmbTop
        '
        Me.cmbTop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbTop.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTop.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmbTop.FormattingEnabled = True
        Me.cmbTop.Location = New System.Drawing.Point(160, 340)
        Me.cmbTop.Name = "cmbTop"
        Me.cmbTop.Size = New System.Drawing.Size(207, 22)
        Me.cmbTop.TabIndex = 26
        '
        'cmdChange
        '
        Me.cmdChange.AllowDrag = False
        Me.cmdChange.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdChange.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdChange.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdChange.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.SipDefaultButton
        Me.cmdChange.ButtonText = ""
        Me.cmdChange.Checked = False
        Me.cmdChange.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.SipRoyal
        Me.cmdChange.DrawEdge = True
        Me.cmdChange.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdChange.FixedMStat = IxsaLix.Controls.Constants.MouseState.SipMSNormal
        Me.cmdChange.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmdChange.GlowEnabled = False
        Me.cmdChange.Image = Nothing
        Me.cmdChange.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.sipCenter
        Me.cmdChange.LngId = 7
        Me.cmdChange.Location = New System.Drawing.Point(373, 312)
        Me.cmdChange.Name = "cmdChange"
        Me.cmdChange.PaintBorder = True
        Me.cmdChange.ShowFocus = True
        Me.cmdChange.Size = New System.Drawing.Size(75, 50)
        Me.cmdChange.TabIndex = 25
        Me.cmdChange.Text = "Ändern"
        Me.cmdChange.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.sipCenter
        Me.cmdChange.ToolTip = ""
        Me.cmdChange.UseFixedBackColor = False
        '
        'chkUseLvl
        '
        Me.chkUseLvl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkUseLvl.AutoSize = True
        Me.chkUseLvl.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkUseLvl.LngId = 2796
        Me.chkUseLvl.Location = New System.Drawing.Point(12, 311)
        Me.chkUseLvl.Name = "chkUseLvl"
        Me.chkUseLvl.Size = New System.Drawing.Size(142, 18)
        Me.chkUseLvl.TabIndex = 24
        Me.chkUseLvl.Text = "Auswahl IPC Level"
        Me.chkUseLvl.UseVisualStyleBackColor = True
        '
        'cmbIpcLvl
        '
        Me.cmbIpcLvl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbIpcLvl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIpcLvl.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.cmbIpcLvl.FormattingEnabled = True
        Me.cmbIpcLvl.Location = New System.Drawing.Point(160, 312)
        Me.cmbIpcLvl.Name = "cmbIpcLvl"
        Me.cmbIpcLvl.Size = New System.Drawing.Size(207, 22)
        Me.cmbIpcLvl.TabIndex = 23
        '
        'btnHelp
        '
        Me.btnHelp.AllowDrag = False
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnHelp.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnHelp.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.SipDefaultButton
        Me.btnHelp.ButtonText = ""
        Me.btnHelp.Checked = False
        Me.btnHelp.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.SipRoyal
        Me.btnHelp.DrawEdge = True
        Me.btnHelp.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnHelp.FixedMStat = IxsaLix.Controls.Constants.MouseState.SipMSNormal
        Me.btnHelp.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnHelp.GlowEnabled = False
        Me.btnHelp.Image = Nothing
        Me.btnHelp.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.sipCenter
        Me.btnHelp.LngId = 0
        Me.btnHelp.Location = New System.Drawing.Point(679, 20)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.PaintBorder = True
        Me.btnHelp.ShowFocus = True
        Me.btnHelp.Size = New System.Drawing.Size(23, 23)
        Me.btnHelp.TabIndex = 20
        Me.btnHelp.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.sipCenter
        Me.btnHelp.ToolTip = ""
        Me.btnHelp.UseFixedBackColor = False
        '
        'chkCpc
        '
        Me.chkCpc.AutoSize = True
        Me.chkCpc.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkCpc.ForeColor = System.Drawing.Color.Blue
        Me.chkCpc.LngId = 0
        Me.chkCpc.Location = New System.Drawing.Point(65, 29)
        Me.chkCpc.Name = "chkCpc"
        Me.chkCpc.Size = New System.Drawing.Size(52, 18)
        Me.chkCpc.TabIndex = 22
        Me.chkCpc.Text = "CPC"
        Me.chkCpc.UseVisualStyleBackColor = True
        '
        'chkEcla
        '
        Me.chkEcla.AutoSize = True
        Me.chkEcla.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkEcla.ForeColor = System.Drawing.Color.DarkViolet
        Me.chkEcla.LngId = 0
        Me.chkEcla.Location = New System.Drawing.Point(122, 29)
        Me.chkEcla.Name = "chkEcla"
        Me.chkEcla.Size = New System.Drawing.Size(58, 18)
        Me.chkEcla.TabIndex = 21
        Me.chkEcla.Text = "ECLA"
        Me.chkEcla.UseVisualStyleBackColor = True
        '
        'chkIco
        '
        Me.chkIco.AutoSize = True
        Me.chkIco.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkIco.ForeColor = System.Drawing.Color.Green
        Me.chkIco.LngId = 0
        Me.chkIco.Location = New System.Drawing.Point(184, 29)
        Me.chkIco.Name = "chkIco"
        Me.chkIco.Size = New System.Drawing.Size(50, 18)
        Me.chkIco.TabIndex = 20
        Me.chkIco.Text = "ICO"
        Me.chkIco.UseVisualStyleBackColor = True
        '
        'FormTopIpc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(808, 646)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(824, 684)
        Me.Name = "FormTopIPC"
        Me.RememberPosition = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Top IPC"
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnClear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.cmdShowInTree, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdLstAddToSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.lstTopIpc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnExcelExport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdChange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnHelp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents lblStat As LngSelect.LocalisedControls.Label
    Friend WithEvents btnOk As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents ipcTree As System.Windows.Forms.TreeView
    Friend WithEvents btnClear As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents chkSmart As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkIpc As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lstTopIpc As IxsaLix.Controls.SipExtendedView
    Friend WithEvents chkCpc As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkEcla As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkIco As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents btnHelp As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents chkUseLvl As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents cmbIpcLvl As System.Windows.Forms.ComboBox
    Friend WithEvents cmdChange As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents cmbTop As System.Windows.Forms.ComboBox
    Friend WithEvents lblLoading As LngSelect.LocalisedControls.Label
    Friend WithEvents progressbar As IxsaLix.Controls.SipProgressBar
    Friend WithEvents btnExcelExport As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents cmdLstAddToSearch As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents cmdShowInTree As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
