<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormExcelExport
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormExcelExport))
        DataGridViewCellStyle2 = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.progBar = New IxsaLix.Controls.SipProgressBar()
        Me.btnCancel = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnChkAll = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnOk = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label1 = New LngSelect.LocalisedControls.Label()
        Me.btnFamilyView = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnHelp = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.chkBxStat = New LngSelect.LocalisedControls.CheckBox()
        Me.chkBxRank = New LngSelect.LocalisedControls.CheckBox()
        Me.chkBxLds = New LngSelect.LocalisedControls.CheckBox()
        Me.GroupBox1 = New LngSelect.LocalisedControls.GroupBox()
        Me.chkPdfLink = New LngSelect.LocalisedControls.CheckBox()
        Me.chkPriority = New LngSelect.LocalisedControls.CheckBox()
        Me.chkCpc = New LngSelect.LocalisedControls.CheckBox()
        Me.chkBxOppDate = New LngSelect.LocalisedControls.CheckBox()
        Me.chkBxFamLegalStat = New LngSelect.LocalisedControls.CheckBox()
        Me.Label3 = New LngSelect.LocalisedControls.Label()
        Me.chkBxFam = New LngSelect.LocalisedControls.CheckBox()
        Me.nudMaxFamCnt = New System.Windows.Forms.NumericUpDown()
        Me.chkBxFamId = New LngSelect.LocalisedControls.CheckBox()
        Me.chkBxIPC = New LngSelect.LocalisedControls.CheckBox()
        Me.chkBxSgt = New LngSelect.LocalisedControls.CheckBox()
        Me.chkBxDocNoLink = New LngSelect.LocalisedControls.CheckBox()
        Me.chkBxImg = New LngSelect.LocalisedControls.CheckBox()
        Me.chkBxTitle = New LngSelect.LocalisedControls.CheckBox()
        Me.chkBxAbst = New LngSelect.LocalisedControls.CheckBox()
        Me.chkBxLegalStat = New LngSelect.LocalisedControls.CheckBox()
        Me.chkBxPub = New LngSelect.LocalisedControls.CheckBox()
        Me.chkBxInv = New LngSelect.LocalisedControls.CheckBox()
        Me.chkBxFiled = New LngSelect.LocalisedControls.CheckBox()
        Me.chkBxApp = New LngSelect.LocalisedControls.CheckBox()
        Me.GroupBox2 = New LngSelect.LocalisedControls.GroupBox()
        Me.btnStatCmt = New LngSelect.LocalisedControls.ToolStripDropDownButtonControl()
        Me.Label4 = New LngSelect.LocalisedControls.Label()
        Me.Label2 = New LngSelect.LocalisedControls.Label()
        Me.chkBxCorpAbst = New LngSelect.LocalisedControls.CheckBox()
        Me.lstAddFlds = New IxsaLix.Controls.SipExtendedView()
        Me.colChk = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colAddFldName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnPatFam = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.btnDoc = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.btnMaxEval = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.btnNone = New LngSelect.LocalisedControls.ToolStripMenuItem()
        Me.Panel1.SuspendLayout()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnChkAll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.btnFamilyView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.nudMaxFamCnt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.btnStatCmt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstAddFlds, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.progBar)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnChkAll)
        Me.Panel1.Location = New System.Drawing.Point(8, 592)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(459, 62)
        Me.Panel1.TabIndex = 35
        '
        'progBar
        '
        Me.progBar.GrayPercent = 0
        Me.progBar.GreenPercent = 0
        Me.progBar.Location = New System.Drawing.Point(0, 29)
        Me.progBar.Name = "progBar"
        Me.progBar.OneStepTimeMS = 0
        Me.progBar.RedPercent = 0
        Me.progBar.Size = New System.Drawing.Size(459, 21)
        Me.progBar.TabIndex = 40
        '
        'btnCancel
        '
        Me.btnCancel.AllowDrag = False
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnCancel.ButtonStyle = CType(1024, IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnCancel.ButtonText = "Cancel"
        Me.btnCancel.Checked = False
        Me.btnCancel.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.LightGreen
        Me.btnCancel.DrawEdge = True
        Me.btnCancel.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.GlowEnabled = False
        Me.btnCancel.Image = Nothing
        Me.btnCancel.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Left
        Me.btnCancel.LngId = 24
        Me.btnCancel.Location = New System.Drawing.Point(380, 0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.PaintBorder = True
        Me.btnCancel.ShowFocus = True
        Me.btnCancel.Size = New System.Drawing.Size(79, 23)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "Abbrechen"
        Me.btnCancel.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Centered
        Me.btnCancel.ToolTip = ""
        Me.btnCancel.UseFixedBackColor = False
        '
        'btnChkAll
        '
        Me.btnChkAll.AllowDrag = False
        Me.btnChkAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnChkAll.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnChkAll.ButtonStyle = CType(1024, IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnChkAll.ButtonText = "2607"
        Me.btnChkAll.Checked = False
        Me.btnChkAll.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.LightGreen
        Me.btnChkAll.DrawEdge = True
        Me.btnChkAll.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnChkAll.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal
        Me.btnChkAll.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnChkAll.GlowEnabled = False
        Me.btnChkAll.Image = Nothing
        Me.btnChkAll.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Left
        Me.btnChkAll.LngId = 2607
        Me.btnChkAll.Location = New System.Drawing.Point(0, 0)
        Me.btnChkAll.Name = "btnChkAll"
        Me.btnChkAll.PaintBorder = True
        Me.btnChkAll.ShowFocus = True
        Me.btnChkAll.Size = New System.Drawing.Size(124, 23)
        Me.btnChkAll.TabIndex = 26
        Me.btnChkAll.Text = "Alle abwählen"
        Me.btnChkAll.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Centered
        Me.btnChkAll.ToolTip = ""
        Me.btnChkAll.UseFixedBackColor = False
        '
        'btnOk
        '
        Me.btnOk.AllowDrag = False
        Me.btnOk.BackColor = System.Drawing.SystemColors.Control
        Me.btnOk.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOk.ButtonStyle = CType(1024, IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnOk.ButtonText = "OK"
        Me.btnOk.Checked = False
        Me.btnOk.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.LightGreen
        Me.btnOk.DrawEdge = True
        Me.btnOk.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnOk.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal
        Me.btnOk.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOk.GlowEnabled = False
        Me.btnOk.Image = Nothing
        Me.btnOk.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Left
        Me.btnOk.LngId = 122
        Me.btnOk.Location = New System.Drawing.Point(270, 592)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.PaintBorder = True
        Me.btnOk.ShowFocus = True
        Me.btnOk.Size = New System.Drawing.Size(79, 23)
        Me.btnOk.TabIndex = 12
        Me.btnOk.Text = "OK"
        Me.btnOk.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Centered
        Me.btnOk.ToolTip = ""
        Me.btnOk.UseFixedBackColor = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Location = New System.Drawing.Point(8, 12)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(346, 53)
        Me.Panel2.TabIndex = 38
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.Label1.LngId = 2610
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(346, 53)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Um ein Excel Dokument zu erzeugen, wählen Sie bitte die Informationen, die hinzug" & _
            "efügt werden sollen."
        '
        'btnFamilyView
        '
        Me.btnFamilyView.AllowDrag = False
        Me.btnFamilyView.BackColor = System.Drawing.SystemColors.Control
        Me.btnFamilyView.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnFamilyView.ButtonStyle = CType(1024, IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnFamilyView.ButtonText = ""
        Me.btnFamilyView.Checked = False
        Me.btnFamilyView.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.LightGreen
        Me.btnFamilyView.DrawEdge = True
        Me.btnFamilyView.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnFamilyView.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal
        Me.btnFamilyView.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnFamilyView.GlowEnabled = False
        Me.btnFamilyView.Image = Nothing
        Me.btnFamilyView.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Left
        Me.btnFamilyView.LngId = 2844
        Me.btnFamilyView.Location = New System.Drawing.Point(270, 563)
        Me.btnFamilyView.Name = "btnFamilyView"
        Me.btnFamilyView.PaintBorder = True
        Me.btnFamilyView.ShowFocus = True
        Me.btnFamilyView.Size = New System.Drawing.Size(197, 23)
        Me.btnFamilyView.TabIndex = 15
        Me.btnFamilyView.Text = "Familienmitglieder auswählen"
        Me.btnFamilyView.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Centered
        Me.btnFamilyView.ToolTip = ""
        Me.btnFamilyView.UseFixedBackColor = False
        '
        'btnHelp
        '
        Me.btnHelp.AllowDrag = False
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnHelp.ButtonStyle = CType(1024, IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnHelp.ButtonText = "?"
        Me.btnHelp.Checked = False
        Me.btnHelp.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.LightGreen
        Me.btnHelp.DrawEdge = True
        Me.btnHelp.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal
        Me.btnHelp.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHelp.ForeColor = System.Drawing.Color.Blue
        Me.btnHelp.GlowEnabled = False
        Me.btnHelp.Image = Nothing
        Me.btnHelp.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Left
        Me.btnHelp.LngId = 1995
        Me.btnHelp.Location = New System.Drawing.Point(445, 12)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.PaintBorder = True
        Me.btnHelp.ShowFocus = True
        Me.btnHelp.Size = New System.Drawing.Size(22, 20)
        Me.btnHelp.TabIndex = 39
        Me.btnHelp.Text = "?"
        Me.btnHelp.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Centered
        Me.btnHelp.ToolTip = ""
        Me.btnHelp.UseFixedBackColor = False
        '
        'chkBxStat
        '
        Me.chkBxStat.AutoSize = True
        Me.chkBxStat.Checked = True
        Me.chkBxStat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBxStat.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkBxStat.LngId = 1020
        Me.chkBxStat.Location = New System.Drawing.Point(8, 8)
        Me.chkBxStat.Name = "chkBxStat"
        Me.chkBxStat.Size = New System.Drawing.Size(62, 17)
        Me.chkBxStat.TabIndex = 21
        Me.chkBxStat.Text = "Status"
        Me.chkBxStat.UseVisualStyleBackColor = True
        '
        'chkBxRank
        '
        Me.chkBxRank.AutoSize = True
        Me.chkBxRank.Checked = True
        Me.chkBxRank.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBxRank.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkBxRank.LngId = 1021
        Me.chkBxRank.Location = New System.Drawing.Point(12, 8)
        Me.chkBxRank.Name = "chkBxRank"
        Me.chkBxRank.Size = New System.Drawing.Size(55, 17)
        Me.chkBxRank.TabIndex = 20
        Me.chkBxRank.Text = "Rank"
        Me.chkBxRank.UseVisualStyleBackColor = True
        '
        'chkBxLds
        '
        Me.chkBxLds.AutoSize = True
        Me.chkBxLds.Checked = True
        Me.chkBxLds.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBxLds.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkBxLds.LngId = 0
        Me.chkBxLds.Location = New System.Drawing.Point(8, 8)
        Me.chkBxLds.Name = "chkBxLds"
        Me.chkBxLds.Size = New System.Drawing.Size(45, 17)
        Me.chkBxLds.TabIndex = 19
        Me.chkBxLds.Text = "Lds"
        Me.chkBxLds.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkPdfLink)
        Me.GroupBox1.Controls.Add(Me.chkPriority)
        Me.GroupBox1.Controls.Add(Me.chkCpc)
        Me.GroupBox1.Controls.Add(Me.chkBxOppDate)
        Me.GroupBox1.Controls.Add(Me.chkBxFamLegalStat)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.chkBxFam)
        Me.GroupBox1.Controls.Add(Me.nudMaxFamCnt)
        Me.GroupBox1.Controls.Add(Me.chkBxFamId)
        Me.GroupBox1.Controls.Add(Me.chkBxIPC)
        Me.GroupBox1.Controls.Add(Me.chkBxSgt)
        Me.GroupBox1.Controls.Add(Me.chkBxDocNoLink)
        Me.GroupBox1.Controls.Add(Me.chkBxImg)
        Me.GroupBox1.Controls.Add(Me.chkBxTitle)
        Me.GroupBox1.Controls.Add(Me.chkBxAbst)
        Me.GroupBox1.Controls.Add(Me.chkBxLegalStat)
        Me.GroupBox1.Controls.Add(Me.chkBxPub)
        Me.GroupBox1.Controls.Add(Me.chkBxInv)
        Me.GroupBox1.Controls.Add(Me.chkBxFiled)
        Me.GroupBox1.Controls.Add(Me.chkBxApp)
        Me.GroupBox1.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.GroupBox1.LngId = 2047
        Me.GroupBox1.Location = New System.Drawing.Point(8, 71)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(459, 266)
        Me.GroupBox1.TabIndex = 36
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Bibliographische Daten"
        '
        'chkPdfLink
        '
        Me.chkPdfLink.AutoSize = True
        Me.chkPdfLink.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkPdfLink.LngId = 7111
        Me.chkPdfLink.Location = New System.Drawing.Point(27, 239)
        Me.chkPdfLink.Name = "chkPdfLink"
        Me.chkPdfLink.Size = New System.Drawing.Size(15, 14)
        Me.chkPdfLink.TabIndex = 52
        Me.chkPdfLink.UseVisualStyleBackColor = True
        '
        'chkPriority
        '
        Me.chkPriority.AutoSize = True
        Me.chkPriority.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkPriority.LngId = 2450
        Me.chkPriority.Location = New System.Drawing.Point(207, 147)
        Me.chkPriority.Name = "chkPriority"
        Me.chkPriority.Size = New System.Drawing.Size(76, 18)
        Me.chkPriority.TabIndex = 51
        Me.chkPriority.Text = "Priorität"
        Me.chkPriority.UseVisualStyleBackColor = True
        Me.chkPriority.Visible = False
        '
        'chkCpc
        '
        Me.chkCpc.AutoSize = True
        Me.chkCpc.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkCpc.LngId = 7105
        Me.chkCpc.Location = New System.Drawing.Point(262, 124)
        Me.chkCpc.Name = "chkCpc"
        Me.chkCpc.Size = New System.Drawing.Size(52, 18)
        Me.chkCpc.TabIndex = 50
        Me.chkCpc.Text = "CPC"
        Me.chkCpc.UseVisualStyleBackColor = True
        '
        'chkBxOppDate
        '
        Me.chkBxOppDate.AutoSize = True
        Me.chkBxOppDate.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkBxOppDate.LngId = 5032
        Me.chkBxOppDate.Location = New System.Drawing.Point(27, 170)
        Me.chkBxOppDate.Name = "chkBxOppDate"
        Me.chkBxOppDate.Size = New System.Drawing.Size(134, 18)
        Me.chkBxOppDate.TabIndex = 48
        Me.chkBxOppDate.Text = "Einspruchsdatum"
        Me.chkBxOppDate.UseVisualStyleBackColor = True
        '
        'chkBxFamLegalStat
        '
        Me.chkBxFamLegalStat.AutoSize = True
        Me.chkBxFamLegalStat.Enabled = False
        Me.chkBxFamLegalStat.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkBxFamLegalStat.LngId = 5027
        Me.chkBxFamLegalStat.Location = New System.Drawing.Point(207, 78)
        Me.chkBxFamLegalStat.Name = "chkBxFamLegalStat"
        Me.chkBxFamLegalStat.Size = New System.Drawing.Size(215, 18)
        Me.chkBxFamLegalStat.TabIndex = 47
        Me.chkBxFamLegalStat.Text = "Rechtsstand der Patentfamilie"
        Me.chkBxFamLegalStat.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Label3.LngId = 110
        Me.Label3.Location = New System.Drawing.Point(364, 33)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 14)
        Me.Label3.TabIndex = 46
        Me.Label3.Text = "max."
        '
        'chkBxFam
        '
        Me.chkBxFam.AutoSize = True
        Me.chkBxFam.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkBxFam.LngId = 159
        Me.chkBxFam.Location = New System.Drawing.Point(207, 32)
        Me.chkBxFam.Name = "chkBxFam"
        Me.chkBxFam.Size = New System.Drawing.Size(108, 18)
        Me.chkBxFam.TabIndex = 45
        Me.chkBxFam.Text = "Patentfamilie"
        Me.chkBxFam.UseVisualStyleBackColor = True
        '
        'nudMaxFamCnt
        '
        Me.nudMaxFamCnt.Enabled = False
        Me.nudMaxFamCnt.Location = New System.Drawing.Point(406, 31)
        Me.nudMaxFamCnt.Maximum = New Decimal(New Integer() {65000, 0, 0, 0})
        Me.nudMaxFamCnt.Name = "nudMaxFamCnt"
        Me.nudMaxFamCnt.Size = New System.Drawing.Size(47, 21)
        Me.nudMaxFamCnt.TabIndex = 44
        Me.nudMaxFamCnt.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'chkBxFamId
        '
        Me.chkBxFamId.AutoSize = True
        Me.chkBxFamId.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkBxFamId.LngId = 5025
        Me.chkBxFamId.Location = New System.Drawing.Point(207, 216)
        Me.chkBxFamId.Name = "chkBxFamId"
        Me.chkBxFamId.Size = New System.Drawing.Size(144, 18)
        Me.chkBxFamId.TabIndex = 38
        Me.chkBxFamId.Text = "interne Familien-ID"
        Me.chkBxFamId.UseVisualStyleBackColor = True
        '
        'chkBxIPC
        '
        Me.chkBxIPC.AutoSize = True
        Me.chkBxIPC.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkBxIPC.LngId = 1771
        Me.chkBxIPC.Location = New System.Drawing.Point(207, 124)
        Me.chkBxIPC.Name = "chkBxIPC"
        Me.chkBxIPC.Size = New System.Drawing.Size(48, 18)
        Me.chkBxIPC.TabIndex = 34
        Me.chkBxIPC.Text = "IPC"
        Me.chkBxIPC.UseVisualStyleBackColor = True
        '
        'chkBxSgt
        '
        Me.chkBxSgt.AutoSize = True
        Me.chkBxSgt.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkBxSgt.LngId = 7085
        Me.chkBxSgt.Location = New System.Drawing.Point(207, 192)
        Me.chkBxSgt.Name = "chkBxSgt"
        Me.chkBxSgt.Size = New System.Drawing.Size(203, 18)
        Me.chkBxSgt.TabIndex = 33
        Me.chkBxSgt.Text = "Patent beinhaltende Ordner"
        Me.chkBxSgt.UseVisualStyleBackColor = True
        '
        'chkBxDocNoLink
        '
        Me.chkBxDocNoLink.AutoSize = True
        Me.chkBxDocNoLink.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkBxDocNoLink.LngId = 2606
        Me.chkBxDocNoLink.Location = New System.Drawing.Point(207, 239)
        Me.chkBxDocNoLink.Name = "chkBxDocNoLink"
        Me.chkBxDocNoLink.Size = New System.Drawing.Size(175, 18)
        Me.chkBxDocNoLink.TabIndex = 32
        Me.chkBxDocNoLink.Text = "Keinen Link exportieren"
        Me.chkBxDocNoLink.UseVisualStyleBackColor = True
        '
        'chkBxImg
        '
        Me.chkBxImg.AutoSize = True
        Me.chkBxImg.Checked = True
        Me.chkBxImg.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBxImg.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkBxImg.LngId = 2315
        Me.chkBxImg.Location = New System.Drawing.Point(27, 32)
        Me.chkBxImg.Name = "chkBxImg"
        Me.chkBxImg.Size = New System.Drawing.Size(48, 18)
        Me.chkBxImg.TabIndex = 15
        Me.chkBxImg.Text = "Bild"
        Me.chkBxImg.UseVisualStyleBackColor = True
        '
        'chkBxTitle
        '
        Me.chkBxTitle.AutoSize = True
        Me.chkBxTitle.Checked = True
        Me.chkBxTitle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBxTitle.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkBxTitle.LngId = 73
        Me.chkBxTitle.Location = New System.Drawing.Point(27, 55)
        Me.chkBxTitle.Name = "chkBxTitle"
        Me.chkBxTitle.Size = New System.Drawing.Size(52, 18)
        Me.chkBxTitle.TabIndex = 16
        Me.chkBxTitle.Text = "Titel"
        Me.chkBxTitle.UseVisualStyleBackColor = True
        '
        'chkBxAbst
        '
        Me.chkBxAbst.AutoSize = True
        Me.chkBxAbst.Checked = True
        Me.chkBxAbst.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBxAbst.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkBxAbst.LngId = 81
        Me.chkBxAbst.Location = New System.Drawing.Point(27, 78)
        Me.chkBxAbst.Name = "chkBxAbst"
        Me.chkBxAbst.Size = New System.Drawing.Size(145, 18)
        Me.chkBxAbst.TabIndex = 17
        Me.chkBxAbst.Text = "Zusammenfassung"
        Me.chkBxAbst.UseVisualStyleBackColor = True
        '
        'chkBxLegalStat
        '
        Me.chkBxLegalStat.AutoSize = True
        Me.chkBxLegalStat.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkBxLegalStat.LngId = 5026
        Me.chkBxLegalStat.Location = New System.Drawing.Point(207, 55)
        Me.chkBxLegalStat.Name = "chkBxLegalStat"
        Me.chkBxLegalStat.Size = New System.Drawing.Size(191, 18)
        Me.chkBxLegalStat.TabIndex = 24
        Me.chkBxLegalStat.Text = "vereinfachter Rechtsstand"
        Me.chkBxLegalStat.UseVisualStyleBackColor = True
        '
        'chkBxPub
        '
        Me.chkBxPub.AutoSize = True
        Me.chkBxPub.Checked = True
        Me.chkBxPub.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBxPub.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkBxPub.LngId = 2605
        Me.chkBxPub.Location = New System.Drawing.Point(27, 147)
        Me.chkBxPub.Name = "chkBxPub"
        Me.chkBxPub.Size = New System.Drawing.Size(174, 18)
        Me.chkBxPub.TabIndex = 29
        Me.chkBxPub.Text = "Veröffentlichungsdatum"
        Me.chkBxPub.UseVisualStyleBackColor = True
        '
        'chkBxInv
        '
        Me.chkBxInv.AutoSize = True
        Me.chkBxInv.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkBxInv.LngId = 828
        Me.chkBxInv.Location = New System.Drawing.Point(27, 216)
        Me.chkBxInv.Name = "chkBxInv"
        Me.chkBxInv.Size = New System.Drawing.Size(75, 18)
        Me.chkBxInv.TabIndex = 23
        Me.chkBxInv.Text = "Erfinder"
        Me.chkBxInv.UseVisualStyleBackColor = True
        '
        'chkBxFiled
        '
        Me.chkBxFiled.AutoSize = True
        Me.chkBxFiled.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkBxFiled.LngId = 71
        Me.chkBxFiled.Location = New System.Drawing.Point(27, 124)
        Me.chkBxFiled.Name = "chkBxFiled"
        Me.chkBxFiled.Size = New System.Drawing.Size(120, 18)
        Me.chkBxFiled.TabIndex = 18
        Me.chkBxFiled.Text = "Anmeldedatum"
        Me.chkBxFiled.UseVisualStyleBackColor = True
        '
        'chkBxApp
        '
        Me.chkBxApp.AutoSize = True
        Me.chkBxApp.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkBxApp.LngId = 120
        Me.chkBxApp.Location = New System.Drawing.Point(27, 193)
        Me.chkBxApp.Name = "chkBxApp"
        Me.chkBxApp.Size = New System.Drawing.Size(85, 18)
        Me.chkBxApp.TabIndex = 22
        Me.chkBxApp.Text = "Anmelder"
        Me.chkBxApp.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.btnStatCmt)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.chkBxCorpAbst)
        Me.GroupBox2.Controls.Add(Me.lstAddFlds)
        Me.GroupBox2.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.GroupBox2.LngId = 2609
        Me.GroupBox2.Location = New System.Drawing.Point(8, 343)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(459, 214)
        Me.GroupBox2.TabIndex = 37
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Firmenspezifische Daten"
        '
        'btnStatCmt
        '
        Me.btnStatCmt.AllowDrag = False
        Me.btnStatCmt.BackColor = System.Drawing.Color.Transparent
        Me.btnStatCmt.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnStatCmt.BackGroundStyle = IxsaLix.Controls.ToolStripDropDownButtonControl.SipToolButtonBGStyle.ReportLight
        Me.btnStatCmt.ButtonStyle = CType(1024, IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnStatCmt.ButtonText = ""
        Me.btnStatCmt.Checked = False
        Me.btnStatCmt.CheckStyle = IxsaLix.Controls.SipContextMenu.CheckType.RadioButton
        Me.btnStatCmt.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.LightGreen
        Me.btnStatCmt.DrawEdge = True
        Me.btnStatCmt.DropDownStyle = IxsaLix.Controls.SipDropDownButton.SipDropDownButtonStyle.ComboStyle
        Me.btnStatCmt.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnStatCmt.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal
        Me.btnStatCmt.FixedText = False
        Me.btnStatCmt.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnStatCmt.GlowEnabled = False
        Me.btnStatCmt.Image = Nothing
        Me.btnStatCmt.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Left
        Me.btnStatCmt.IsForToolStrip = True
        Me.btnStatCmt.ItemHeight = 20
        Me.btnStatCmt.LngId = 0
        Me.btnStatCmt.Location = New System.Drawing.Point(132, 55)
        Me.btnStatCmt.MinimumSize = New System.Drawing.Size(23, 20)
        Me.btnStatCmt.Name = "btnStatCmt"
        Me.btnStatCmt.PaintBorder = True
        Me.btnStatCmt.SelectedItem = "This should never appear!"
        Me.btnStatCmt.SelectedKey = ""
        Me.btnStatCmt.ShowArrow = True
        Me.btnStatCmt.ShowCheck = False
        Me.btnStatCmt.ShowFocus = True
        Me.btnStatCmt.ShowImage = True
        Me.btnStatCmt.Size = New System.Drawing.Size(321, 23)
        Me.btnStatCmt.TabIndex = 71
        Me.btnStatCmt.Text = "This should never appear!"
        Me.btnStatCmt.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnStatCmt.ToolTip = ""
        Me.btnStatCmt.UseFixedBackColor = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Label4.LngId = 2608
        Me.Label4.Location = New System.Drawing.Point(3, 60)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(130, 14)
        Me.Label4.TabIndex = 37
        Me.Label4.Text = "Status-Kommentar:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Label2.LngId = 1582
        Me.Label2.Location = New System.Drawing.Point(6, 90)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(121, 14)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "Zusätzliche Felder"
        '
        'chkBxCorpAbst
        '
        Me.chkBxCorpAbst.AutoSize = True
        Me.chkBxCorpAbst.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkBxCorpAbst.LngId = 1628
        Me.chkBxCorpAbst.Location = New System.Drawing.Point(6, 30)
        Me.chkBxCorpAbst.Name = "chkBxCorpAbst"
        Me.chkBxCorpAbst.Size = New System.Drawing.Size(120, 18)
        Me.chkBxCorpAbst.TabIndex = 31
        Me.chkBxCorpAbst.Text = "Firmenabstract"
        Me.chkBxCorpAbst.UseVisualStyleBackColor = True
        '
        'lstAddFlds
        '
        Me.lstAddFlds.AllowUserToAddRows = False
        Me.lstAddFlds.AllowUserToDeleteRows = False
        Me.lstAddFlds.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstAddFlds.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.lstAddFlds.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstAddFlds.AutoResizeCols = True
        Me.lstAddFlds.BackgroundColor = System.Drawing.Color.White
        Me.lstAddFlds.BorderColor = System.Drawing.Color.Gray
        Me.lstAddFlds.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstAddFlds.ColorGradientSelection = True
        Me.lstAddFlds.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.lstAddFlds.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colChk, Me.colAddFldName})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Verdana", 8.25!)
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstAddFlds.DefaultCellStyle = DataGridViewCellStyle3
        Me.lstAddFlds.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstAddFlds.GridColor = System.Drawing.Color.White
        Me.lstAddFlds.Location = New System.Drawing.Point(6, 106)
        Me.lstAddFlds.MultiSelect = False
        Me.lstAddFlds.Name = "lstAddFlds"
        Me.lstAddFlds.ResizeColumn = 4
        Me.lstAddFlds.RowHeadersVisible = False
        Me.lstAddFlds.RowHeight = 22
        Me.lstAddFlds.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lstAddFlds.ScrollPosition = 0
        Me.lstAddFlds.SelectedKeys = CType(resources.GetObject("lstAddFlds.SelectedKeys"), System.Collections.ArrayList)
        Me.lstAddFlds.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstAddFlds.ShowSubText = False
        Me.lstAddFlds.Size = New System.Drawing.Size(447, 102)
        Me.lstAddFlds.SubTextEndColumn = 0
        Me.lstAddFlds.SubTextHeight = 0
        Me.lstAddFlds.SubTextMultiline = False
        Me.lstAddFlds.SubTextPositionY = 0
        Me.lstAddFlds.SubTextStartColumn = 0
        Me.lstAddFlds.TabIndex = 33
        Me.lstAddFlds.VariantRowMarking = False
        '
        'colChk
        '
        Me.colChk.HeaderText = ""
        Me.colChk.Name = "colChk"
        Me.colChk.Width = 50
        '
        'colAddFldName
        '
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.colAddFldName.DefaultCellStyle = DataGridViewCellStyle2
        Me.colAddFldName.Name = "colAddFldName"
        Me.colAddFldName.ReadOnly = True
        Me.colAddFldName.Width = 447
        '
        'btnPatFam
        '
        Me.btnPatFam.LngId = 5029
        Me.btnPatFam.Name = "btnPatFam"
        Me.btnPatFam.Size = New System.Drawing.Size(120, 22)
        Me.btnPatFam.Text = "letzter Status-Kommentar aus Patentfamilie"
        '
        'btnDoc
        '
        Me.btnDoc.LngId = 5030
        Me.btnDoc.Name = "btnDoc"
        Me.btnDoc.Size = New System.Drawing.Size(120, 22)
        Me.btnDoc.Text = "letzter Status-Kommentar aus Dokument"
        '
        'btnMaxEval
        '
        Me.btnMaxEval.LngId = 5031
        Me.btnMaxEval.Name = "btnMaxEval"
        Me.btnMaxEval.Size = New System.Drawing.Size(120, 22)
        Me.btnMaxEval.Text = "höchster Status-Kommentar aus Patentfamilie"
        '
        'btnNone
        '
        Me.btnNone.LngId = 0
        Me.btnNone.Name = "btnNone"
        Me.btnNone.Size = New System.Drawing.Size(120, 22)
        Me.btnNone.Text = "<none>"
        '
        'FormExcelExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(475, 655)
        Me.Controls.Add(Me.btnFamilyView)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.chkBxStat)
        Me.Controls.Add(Me.chkBxRank)
        Me.Controls.Add(Me.chkBxLds)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(491, 694)
        Me.MinimumSize = New System.Drawing.Size(491, 694)
        Me.Name = "FormExcelExport"
        Me.Text = "Excel Export"
        Me.Panel1.ResumeLayout(False)
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnChkAll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnOk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        CType(Me.btnFamilyView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnHelp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.nudMaxFamCnt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.btnStatCmt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstAddFlds, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOk As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnCancel As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents Label1 As LngSelect.LocalisedControls.Label
    Friend WithEvents chkBxImg As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkBxTitle As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkBxAbst As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkBxFiled As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkBxLds As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkBxRank As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkBxStat As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkBxApp As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkBxInv As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkBxLegalStat As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents btnChkAll As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents chkBxPub As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkBxCorpAbst As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkBxDocNoLink As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents lstAddFlds As IxsaLix.Controls.SipExtendedView
    Friend WithEvents Label2 As LngSelect.LocalisedControls.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents GroupBox2 As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnHelp As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents Label4 As LngSelect.LocalisedControls.Label
    Friend WithEvents chkBxSgt As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkBxIPC As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents progBar As IxsaLix.Controls.SipProgressBar
    Friend WithEvents chkBxFamId As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkBxFam As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents nudMaxFamCnt As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As LngSelect.LocalisedControls.Label
    Friend WithEvents chkBxFamLegalStat As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents colChk As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colAddFldName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnStatCmt As LngSelect.LocalisedControls.ToolStripDropDownButtonControl
    Friend WithEvents btnPatFam As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents btnDoc As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents btnMaxEval As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents btnNone As LngSelect.LocalisedControls.ToolStripMenuItem
    Friend WithEvents chkBxOppDate As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents btnFamilyView As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents chkCpc As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkPriority As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents chkPdfLink As LngSelect.LocalisedControls.CheckBox
End Class
