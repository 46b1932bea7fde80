<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCmt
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCmt))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.pnlSveCncl = New System.Windows.Forms.Panel()
        Me.rTxtBxName = New IxsaLix.Controls.SipFlatTextBox()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.cmdSveCmt = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.cmdCancel = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.rTxtBxDte = New IxsaLix.Controls.SipFlatTextBox()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.rTxtBxPatNo = New IxsaLix.Controls.SipFlatTextBox()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.rTxtBxCmt = New IxsaLix.Controls.SipFlatTextBox()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.cmboBoxStat = New IxsaLix.Controls.SipDropDownButton()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.cmdNewCmt = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.btnCmtHstr = New LngSelect.LocalisedControls.Button()
        Me.rTxtBxAbst = New IxsaLix.Controls.SipFlatTextBox()
        Me.lblFamCmt = New LngSelect.LocalisedControls.Label()
        Me.dataGridVwPatCmt = New IxsaLix.Controls.SipExtendedView()
        Me.clmnPatNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmnDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmnCmtName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmnCmt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmnClr = New IxsaLix.Controls.SipImageColumn()
        Me.clmnStat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmnRem = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.clmnTme = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmnCmtId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblPatCmt = New LngSelect.LocalisedControls.Label()
        Me.line = New LngSelect.LocalisedControls.GroupBox()
        Me.addFldTab = New AddFldTable()
        Me.lblAddFld = New LngSelect.LocalisedControls.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.pnlSveCncl.SuspendLayout()
        CType(Me.cmdSveCmt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel7.SuspendLayout()
        CType(Me.cmboBoxStat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdNewCmt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel6.SuspendLayout()
        CType(Me.dataGridVwPatCmt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "test.png")
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(14, 537)
        Me.Panel2.TabIndex = 0
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(14, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(1079, 14)
        Me.Panel4.TabIndex = 3
        '
        'Panel5
        '
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(14, 523)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(1079, 14)
        Me.Panel5.TabIndex = 4
        '
        'pnlSveCncl
        '
        Me.pnlSveCncl.Controls.Add(Me.rTxtBxName)
        Me.pnlSveCncl.Controls.Add(Me.Panel12)
        Me.pnlSveCncl.Controls.Add(Me.cmdSveCmt)
        Me.pnlSveCncl.Controls.Add(Me.Panel13)
        Me.pnlSveCncl.Controls.Add(Me.cmdCancel)
        Me.pnlSveCncl.Controls.Add(Me.Panel11)
        Me.pnlSveCncl.Controls.Add(Me.rTxtBxDte)
        Me.pnlSveCncl.Controls.Add(Me.Panel10)
        Me.pnlSveCncl.Controls.Add(Me.rTxtBxPatNo)
        Me.pnlSveCncl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSveCncl.Location = New System.Drawing.Point(0, 394)
        Me.pnlSveCncl.Name = "pnlSveCncl"
        Me.pnlSveCncl.Size = New System.Drawing.Size(1079, 21)
        Me.pnlSveCncl.TabIndex = 24
        '
        'rTxtBxName
        '
        Me.rTxtBxName.AutomatikScrollManagment = True
        Me.rTxtBxName.AutoUpdateLinks = True
        Me.rTxtBxName.BackColor = System.Drawing.SystemColors.Window
        Me.rTxtBxName.BorderColor = System.Drawing.Color.Gray
        Me.rTxtBxName.DetectUrls = True
        Me.rTxtBxName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rTxtBxName.DrawBorder = True
        Me.rTxtBxName.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rTxtBxName.HideSelection = False
        Me.rTxtBxName.Location = New System.Drawing.Point(377, 0)
        Me.rTxtBxName.Multiline = False
        Me.rTxtBxName.Name = "rTxtBxName"
        Me.rTxtBxName.ReadOnly = True
        Me.rTxtBxName.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs18\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rTxtBxName.ScrollBars = IxsaLix.Controls.SipFlatTextBox.SipScrollBars.Vertical
        Me.rTxtBxName.ScrollPosition = 0
        Me.rTxtBxName.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rTxtBxName.SelectedText = ""
        Me.rTxtBxName.SelectionBackColor = System.Drawing.Color.White
        Me.rTxtBxName.SelectionColor = System.Drawing.Color.Black
        Me.rTxtBxName.SelectionFont = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rTxtBxName.SelectionLength = 0
        Me.rTxtBxName.SelectionStart = 0
        Me.rTxtBxName.SimpleSearchEnabled = False
        Me.rTxtBxName.Size = New System.Drawing.Size(446, 21)
        Me.rTxtBxName.TabIndex = 26
        Me.rTxtBxName.TextBoxWhiteBorder = 3L
        '
        'Panel12
        '
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel12.Location = New System.Drawing.Point(823, 0)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(10, 21)
        Me.Panel12.TabIndex = 27
        '
        'cmdSveCmt
        '
        Me.cmdSveCmt.AllowDrag = False
        Me.cmdSveCmt.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdSveCmt.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdSveCmt.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.ShrinkText
        Me.cmdSveCmt.ButtonText = ""
        Me.cmdSveCmt.Checked = False
        Me.cmdSveCmt.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Normal
        Me.cmdSveCmt.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmdSveCmt.DrawEdge = True
        Me.cmdSveCmt.Enabled = False
        Me.cmdSveCmt.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdSveCmt.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal
        Me.cmdSveCmt.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSveCmt.GlowEnabled = False
        Me.cmdSveCmt.Image = Nothing
        Me.cmdSveCmt.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.MiddleLeft
        Me.cmdSveCmt.LngId = CType(211, Long)
        Me.cmdSveCmt.Location = New System.Drawing.Point(833, 0)
        Me.cmdSveCmt.Name = "cmdSveCmt"
        Me.cmdSveCmt.PaintBorder = True
        Me.cmdSveCmt.ShowFocus = True
        Me.cmdSveCmt.Size = New System.Drawing.Size(118, 21)
        Me.cmdSveCmt.TabIndex = 28
        Me.cmdSveCmt.Text = "Save"
        Me.cmdSveCmt.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.cmdSveCmt.ToolTip = ""
        Me.cmdSveCmt.UseFixedBackColor = False
        '
        'Panel13
        '
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel13.Location = New System.Drawing.Point(951, 0)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(10, 21)
        Me.Panel13.TabIndex = 29
        '
        'cmdCancel
        '
        Me.cmdCancel.AllowDrag = False
        Me.cmdCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdCancel.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdCancel.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.ShrinkText
        Me.cmdCancel.ButtonText = ""
        Me.cmdCancel.Checked = False
        Me.cmdCancel.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Normal
        Me.cmdCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmdCancel.DrawEdge = True
        Me.cmdCancel.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdCancel.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal
        Me.cmdCancel.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.GlowEnabled = False
        Me.cmdCancel.Image = Nothing
        Me.cmdCancel.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.MiddleLeft
        Me.cmdCancel.LngId = CType(24, Long)
        Me.cmdCancel.Location = New System.Drawing.Point(961, 0)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.PaintBorder = True
        Me.cmdCancel.ShowFocus = True
        Me.cmdCancel.Size = New System.Drawing.Size(118, 21)
        Me.cmdCancel.TabIndex = 30
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.cmdCancel.ToolTip = ""
        Me.cmdCancel.UseFixedBackColor = False
        '
        'Panel11
        '
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel11.Location = New System.Drawing.Point(367, 0)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(10, 21)
        Me.Panel11.TabIndex = 25
        '
        'rTxtBxDte
        '
        Me.rTxtBxDte.AutomatikScrollManagment = True
        Me.rTxtBxDte.AutoUpdateLinks = True
        Me.rTxtBxDte.BackColor = System.Drawing.SystemColors.Window
        Me.rTxtBxDte.BorderColor = System.Drawing.Color.Gray
        Me.rTxtBxDte.DetectUrls = True
        Me.rTxtBxDte.Dock = System.Windows.Forms.DockStyle.Left
        Me.rTxtBxDte.DrawBorder = True
        Me.rTxtBxDte.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rTxtBxDte.HideSelection = False
        Me.rTxtBxDte.Location = New System.Drawing.Point(183, 0)
        Me.rTxtBxDte.Multiline = False
        Me.rTxtBxDte.Name = "rTxtBxDte"
        Me.rTxtBxDte.ReadOnly = True
        Me.rTxtBxDte.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs18\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rTxtBxDte.ScrollBars = IxsaLix.Controls.SipFlatTextBox.SipScrollBars.Vertical
        Me.rTxtBxDte.ScrollPosition = 0
        Me.rTxtBxDte.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rTxtBxDte.SelectedText = ""
        Me.rTxtBxDte.SelectionBackColor = System.Drawing.Color.White
        Me.rTxtBxDte.SelectionColor = System.Drawing.Color.Black
        Me.rTxtBxDte.SelectionFont = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rTxtBxDte.SelectionLength = 0
        Me.rTxtBxDte.SelectionStart = 0
        Me.rTxtBxDte.SimpleSearchEnabled = False
        Me.rTxtBxDte.Size = New System.Drawing.Size(184, 21)
        Me.rTxtBxDte.TabIndex = 24
        Me.rTxtBxDte.TextBoxWhiteBorder = 3L
        '
        'Panel10
        '
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel10.Location = New System.Drawing.Point(173, 0)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(10, 21)
        Me.Panel10.TabIndex = 23
        '
        'rTxtBxPatNo
        '
        Me.rTxtBxPatNo.AutomatikScrollManagment = True
        Me.rTxtBxPatNo.AutoUpdateLinks = True
        Me.rTxtBxPatNo.BackColor = System.Drawing.SystemColors.Window
        Me.rTxtBxPatNo.BorderColor = System.Drawing.Color.Gray
        Me.rTxtBxPatNo.DetectUrls = True
        Me.rTxtBxPatNo.Dock = System.Windows.Forms.DockStyle.Left
        Me.rTxtBxPatNo.DrawBorder = True
        Me.rTxtBxPatNo.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rTxtBxPatNo.HideSelection = False
        Me.rTxtBxPatNo.Location = New System.Drawing.Point(0, 0)
        Me.rTxtBxPatNo.Multiline = False
        Me.rTxtBxPatNo.Name = "rTxtBxPatNo"
        Me.rTxtBxPatNo.ReadOnly = True
        Me.rTxtBxPatNo.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs18\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rTxtBxPatNo.ScrollBars = IxsaLix.Controls.SipFlatTextBox.SipScrollBars.Vertical
        Me.rTxtBxPatNo.ScrollPosition = 0
        Me.rTxtBxPatNo.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rTxtBxPatNo.SelectedText = ""
        Me.rTxtBxPatNo.SelectionBackColor = System.Drawing.Color.White
        Me.rTxtBxPatNo.SelectionColor = System.Drawing.Color.Black
        Me.rTxtBxPatNo.SelectionFont = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rTxtBxPatNo.SelectionLength = 0
        Me.rTxtBxPatNo.SelectionStart = 0
        Me.rTxtBxPatNo.SimpleSearchEnabled = False
        Me.rTxtBxPatNo.Size = New System.Drawing.Size(173, 21)
        Me.rTxtBxPatNo.TabIndex = 17
        Me.rTxtBxPatNo.TextBoxWhiteBorder = 3L
        '
        'Panel14
        '
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel14.Location = New System.Drawing.Point(0, 380)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(1079, 14)
        Me.Panel14.TabIndex = 25
        '
        'rTxtBxCmt
        '
        Me.rTxtBxCmt.AutomatikScrollManagment = True
        Me.rTxtBxCmt.AutoUpdateLinks = True
        Me.rTxtBxCmt.BackColor = System.Drawing.SystemColors.Window
        Me.rTxtBxCmt.BorderColor = System.Drawing.Color.Gray
        Me.rTxtBxCmt.DetectUrls = True
        Me.rTxtBxCmt.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.rTxtBxCmt.DrawBorder = True
        Me.rTxtBxCmt.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rTxtBxCmt.HideSelection = False
        Me.rTxtBxCmt.Location = New System.Drawing.Point(0, 284)
        Me.rTxtBxCmt.MinimumSize = New System.Drawing.Size(80, 91)
        Me.rTxtBxCmt.Multiline = True
        Me.rTxtBxCmt.Name = "rTxtBxCmt"
        Me.rTxtBxCmt.ReadOnly = False
        Me.rTxtBxCmt.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs18\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rTxtBxCmt.ScrollBars = IxsaLix.Controls.SipFlatTextBox.SipScrollBars.Vertical
        Me.rTxtBxCmt.ScrollPosition = 0
        Me.rTxtBxCmt.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rTxtBxCmt.SelectedText = ""
        Me.rTxtBxCmt.SelectionBackColor = System.Drawing.Color.White
        Me.rTxtBxCmt.SelectionColor = System.Drawing.Color.Black
        Me.rTxtBxCmt.SelectionFont = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rTxtBxCmt.SelectionLength = 0
        Me.rTxtBxCmt.SelectionStart = 0
        Me.rTxtBxCmt.SimpleSearchEnabled = False
        Me.rTxtBxCmt.Size = New System.Drawing.Size(1079, 96)
        Me.rTxtBxCmt.TabIndex = 23
        Me.rTxtBxCmt.TextBoxWhiteBorder = 3L
        '
        'Panel15
        '
        Me.Panel15.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel15.Location = New System.Drawing.Point(0, 270)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(1079, 14)
        Me.Panel15.TabIndex = 26
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.cmboBoxStat)
        Me.Panel7.Controls.Add(Me.Panel8)
        Me.Panel7.Controls.Add(Me.cmdNewCmt)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel7.Location = New System.Drawing.Point(0, 246)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(1079, 24)
        Me.Panel7.TabIndex = 22
        '
        'cmboBoxStat
        '
        Me.cmboBoxStat.AllowDrag = False
        Me.cmboBoxStat.BackColor = System.Drawing.SystemColors.Control
        Me.cmboBoxStat.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmboBoxStat.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.ShrinkText
        Me.cmboBoxStat.ButtonText = ""
        Me.cmboBoxStat.Checked = False
        Me.cmboBoxStat.CheckStyle = IxsaLix.Controls.SipContextMenu.CheckType.DownArrow
        Me.cmboBoxStat.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Normal
        Me.cmboBoxStat.Dock = System.Windows.Forms.DockStyle.Left
        Me.cmboBoxStat.DrawEdge = True
        Me.cmboBoxStat.DropDownStyle = IxsaLix.Controls.SipDropDownButton.SipDropDownButtonStyle.[Default]
        Me.cmboBoxStat.FixedBackColor = System.Drawing.SystemColors.Control
        Me.cmboBoxStat.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal
        Me.cmboBoxStat.FixedText = False
        Me.cmboBoxStat.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmboBoxStat.GlowEnabled = False
        Me.cmboBoxStat.Image = Nothing
        Me.cmboBoxStat.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.MiddleLeft
        Me.cmboBoxStat.ItemHeight = 20
        Me.cmboBoxStat.Location = New System.Drawing.Point(183, 0)
        Me.cmboBoxStat.MinimumSize = New System.Drawing.Size(20, 20)
        Me.cmboBoxStat.Name = "cmboBoxStat"
        Me.cmboBoxStat.PaintBorder = True
        Me.cmboBoxStat.SelectedItem = ""
        Me.cmboBoxStat.SelectedKey = ""
        Me.cmboBoxStat.ShowArrow = True
        Me.cmboBoxStat.ShowCheck = False
        Me.cmboBoxStat.ShowFocus = True
        Me.cmboBoxStat.ShowImage = True
        Me.cmboBoxStat.Size = New System.Drawing.Size(173, 24)
        Me.cmboBoxStat.TabIndex = 23
        Me.cmboBoxStat.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.cmboBoxStat.ToolTip = ""
        Me.cmboBoxStat.UseFixedBackColor = False
        '
        'Panel8
        '
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel8.Location = New System.Drawing.Point(173, 0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(10, 24)
        Me.Panel8.TabIndex = 22
        '
        'cmdNewCmt
        '
        Me.cmdNewCmt.AllowDrag = False
        Me.cmdNewCmt.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdNewCmt.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cmdNewCmt.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.ShrinkText
        Me.cmdNewCmt.ButtonText = ""
        Me.cmdNewCmt.Checked = False
        Me.cmdNewCmt.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Normal
        Me.cmdNewCmt.Dock = System.Windows.Forms.DockStyle.Left
        Me.cmdNewCmt.DrawEdge = True
        Me.cmdNewCmt.FixedBackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.cmdNewCmt.FixedMStat = IxsaLix.Controls.Constants.MouseState.Normal
        Me.cmdNewCmt.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNewCmt.GlowEnabled = False
        Me.cmdNewCmt.Image = Nothing
        Me.cmdNewCmt.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.MiddleLeft
        Me.cmdNewCmt.LngId = CType(2533, Long)
        Me.cmdNewCmt.Location = New System.Drawing.Point(0, 0)
        Me.cmdNewCmt.Name = "cmdNewCmt"
        Me.cmdNewCmt.PaintBorder = True
        Me.cmdNewCmt.ShowFocus = True
        Me.cmdNewCmt.Size = New System.Drawing.Size(173, 24)
        Me.cmdNewCmt.TabIndex = 21
        Me.cmdNewCmt.Text = "Add comment"
        Me.cmdNewCmt.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.cmdNewCmt.ToolTip = ""
        Me.cmdNewCmt.UseFixedBackColor = False
        '
        'Panel16
        '
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel16.Location = New System.Drawing.Point(0, 232)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(1079, 14)
        Me.Panel16.TabIndex = 27
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Panel1.Controls.Add(Me.SplitContainer1)
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1107, 537)
        Me.Panel1.TabIndex = 23
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.Gray
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(14, 14)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SplitContainer1.Panel1.Controls.Add(Me.rTxtBxAbst)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel6)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblFamCmt)
        Me.SplitContainer1.Panel1MinSize = 70
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.SplitContainer1.Panel2.Controls.Add(Me.dataGridVwPatCmt)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel16)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel7)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblPatCmt)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel15)
        Me.SplitContainer1.Panel2.Controls.Add(Me.line)
        Me.SplitContainer1.Panel2.Controls.Add(Me.addFldTab)
        Me.SplitContainer1.Panel2.Controls.Add(Me.rTxtBxCmt)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblAddFld)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel14)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlSveCncl)
        Me.SplitContainer1.Size = New System.Drawing.Size(1079, 509)
        Me.SplitContainer1.Panel2MinSize = 340
        Me.SplitContainer1.SplitterDistance = 90
        Me.SplitContainer1.TabIndex = 31
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.btnCmtHstr)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel6.Location = New System.Drawing.Point(0, 65)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(1079, 25)
        Me.Panel6.TabIndex = 7
        '
        'btnCmtHstr
        '
        Me.btnCmtHstr.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnCmtHstr.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnCmtHstr.LngId = CType(2255, Long)
        Me.btnCmtHstr.Location = New System.Drawing.Point(0, 0)
        Me.btnCmtHstr.Name = "btnCmtHstr"
        Me.btnCmtHstr.Size = New System.Drawing.Size(70, 25)
        Me.btnCmtHstr.TabIndex = 23
        Me.btnCmtHstr.Text = "History"
        Me.btnCmtHstr.UseVisualStyleBackColor = True
        '
        'rTxtBxAbst
        '
        Me.rTxtBxAbst.AutomatikScrollManagment = True
        Me.rTxtBxAbst.AutoUpdateLinks = True
        Me.rTxtBxAbst.BackColor = System.Drawing.SystemColors.Window
        Me.rTxtBxAbst.BorderColor = System.Drawing.Color.Gray
        Me.rTxtBxAbst.DetectUrls = True
        Me.rTxtBxAbst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rTxtBxAbst.DrawBorder = True
        Me.rTxtBxAbst.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rTxtBxAbst.HideSelection = False
        Me.rTxtBxAbst.Location = New System.Drawing.Point(0, 20)
        Me.rTxtBxAbst.Multiline = True
        Me.rTxtBxAbst.Name = "rTxtBxAbst"
        Me.rTxtBxAbst.ReadOnly = False
        Me.rTxtBxAbst.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs18\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rTxtBxAbst.ScrollBars = IxsaLix.Controls.SipFlatTextBox.SipScrollBars.Vertical
        Me.rTxtBxAbst.ScrollPosition = 0
        Me.rTxtBxAbst.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.rTxtBxAbst.SelectedText = ""
        Me.rTxtBxAbst.SelectionBackColor = System.Drawing.Color.White
        Me.rTxtBxAbst.SelectionColor = System.Drawing.Color.Black
        Me.rTxtBxAbst.SelectionFont = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rTxtBxAbst.SelectionLength = 0
        Me.rTxtBxAbst.SelectionStart = 0
        Me.rTxtBxAbst.SimpleSearchEnabled = False
        Me.rTxtBxAbst.Size = New System.Drawing.Size(1079, 45)
        Me.rTxtBxAbst.TabIndex = 6
        Me.rTxtBxAbst.TextBoxWhiteBorder = 3L
        '
        'lblFamCmt
        '
        Me.lblFamCmt.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFamCmt.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFamCmt.LngId = CType(0, Long)
        Me.lblFamCmt.Location = New System.Drawing.Point(0, 0)
        Me.lblFamCmt.Name = "lblFamCmt"
        Me.lblFamCmt.Size = New System.Drawing.Size(1079, 20)
        Me.lblFamCmt.TabIndex = 5
        Me.lblFamCmt.Text = "-"
        Me.lblFamCmt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dataGridVwPatCmt
        '
        Me.dataGridVwPatCmt.AllowUserToAddRows = False
        Me.dataGridVwPatCmt.AllowUserToDeleteRows = False
        Me.dataGridVwPatCmt.AllowUserToResizeRows = False
        Me.dataGridVwPatCmt.AutoResizeCols = True
        Me.dataGridVwPatCmt.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dataGridVwPatCmt.BorderColor = System.Drawing.Color.Gray
        Me.dataGridVwPatCmt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dataGridVwPatCmt.ColorGradientSelection = True
        Me.dataGridVwPatCmt.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.MenuHighlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dataGridVwPatCmt.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dataGridVwPatCmt.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmnPatNo, Me.clmnDate, Me.clmnCmtName, Me.clmnCmt, Me.clmnClr, Me.clmnStat, Me.clmnRem, Me.clmnTme, Me.clmnCmtId})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.MenuText
        DataGridViewCellStyle5.Padding = New System.Windows.Forms.Padding(5, 2, 2, 2)
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.MenuText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dataGridVwPatCmt.DefaultCellStyle = DataGridViewCellStyle5
        Me.dataGridVwPatCmt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dataGridVwPatCmt.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dataGridVwPatCmt.GridColor = System.Drawing.Color.White
        Me.dataGridVwPatCmt.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dataGridVwPatCmt.Location = New System.Drawing.Point(0, 100)
        Me.dataGridVwPatCmt.MultiSelect = False
        Me.dataGridVwPatCmt.Name = "dataGridVwPatCmt"
        Me.dataGridVwPatCmt.ResizeColumn = -1
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.Padding = New System.Windows.Forms.Padding(50, 0, 2, 0)
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dataGridVwPatCmt.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dataGridVwPatCmt.RowHeadersVisible = False
        Me.dataGridVwPatCmt.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.dataGridVwPatCmt.RowHeight = 20
        DataGridViewCellStyle3.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.dataGridVwPatCmt.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dataGridVwPatCmt.ScrollPosition = 0
        Me.dataGridVwPatCmt.SelectedKeys = CType(resources.GetObject("dataGridVwPatCmt.SelectedKeys"), System.Collections.ArrayList)
        Me.dataGridVwPatCmt.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dataGridVwPatCmt.ShowEditingIcon = False
        Me.dataGridVwPatCmt.ShowSubText = False
        Me.dataGridVwPatCmt.Size = New System.Drawing.Size(1079, 132)
        Me.dataGridVwPatCmt.SubTextEndColumn = 0
        Me.dataGridVwPatCmt.SubTextHeight = 0
        Me.dataGridVwPatCmt.SubTextMultiline = False
        Me.dataGridVwPatCmt.SubTextPositionY = 0
        Me.dataGridVwPatCmt.SubTextStartColumn = 0
        Me.dataGridVwPatCmt.TabIndex = 21
        Me.dataGridVwPatCmt.VariantRowMarking = False
        '
        'clmnPatNo
        '
        Me.clmnPatNo.FillWeight = 20.0!
        Me.clmnPatNo.HeaderText = "2424"
        Me.clmnPatNo.Name = "clmnPatNo"
        Me.clmnPatNo.ReadOnly = True
        Me.clmnPatNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmnPatNo.Width = 150
        '
        'clmnDate
        '
        Me.clmnDate.HeaderText = "1049"
        Me.clmnDate.Name = "clmnDate"
        Me.clmnDate.ReadOnly = True
        Me.clmnDate.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmnDate.Width = 170
        '
        'clmnCmtName
        '
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clmnCmtName.DefaultCellStyle = DataGridViewCellStyle7
        Me.clmnCmtName.HeaderText = "2425"
        Me.clmnCmtName.Name = "clmnCmtName"
        Me.clmnCmtName.ReadOnly = True
        Me.clmnCmtName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmnCmtName.Width = 180
        '
        'clmnCmt
        '
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.NullValue = Nothing
        Me.clmnCmt.DefaultCellStyle = DataGridViewCellStyle6
        Me.clmnCmt.HeaderText = "66"
        Me.clmnCmt.Name = "clmnCmt"
        Me.clmnCmt.ReadOnly = True
        Me.clmnCmt.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clmnCmt.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmnCmt.Width = 306
        '
        'clmnClr
        '
        Me.clmnClr.Cursor = System.Windows.Forms.Cursors.Arrow
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.clmnClr.DefaultCellStyle = DataGridViewCellStyle8
        Me.clmnClr.HeaderText = ""
        Me.clmnClr.Name = "clmnClr"
        Me.clmnClr.ReadOnly = True
        Me.clmnClr.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.clmnClr.Width = 40
        '
        'clmnStat
        '
        Me.clmnStat.HeaderText = "2048"
        Me.clmnStat.Name = "clmnStat"
        Me.clmnStat.ReadOnly = True
        Me.clmnStat.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmnStat.Width = 180
        '
        'clmnRem
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.clmnRem.DefaultCellStyle = DataGridViewCellStyle9
        Me.clmnRem.HeaderText = ""
        Me.clmnRem.Name = "clmnRem"
        Me.clmnRem.Width = 50
        '
        'clmnTme
        '
        Me.clmnTme.HeaderText = "invisibleDteTme"
        Me.clmnTme.Name = "clmnTme"
        Me.clmnTme.ReadOnly = True
        Me.clmnTme.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.clmnTme.Visible = False
        '
        'clmnCmtId
        '
        Me.clmnCmtId.HeaderText = "invisibleCmtId"
        Me.clmnCmtId.Name = "clmnCmtId"
        Me.clmnCmtId.Visible = False
        '
        'lblPatCmt
        '
        Me.lblPatCmt.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPatCmt.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPatCmt.LngId = CType(0, Long)
        Me.lblPatCmt.Location = New System.Drawing.Point(0, 80)
        Me.lblPatCmt.Name = "lblPatCmt"
        Me.lblPatCmt.Size = New System.Drawing.Size(1079, 20)
        Me.lblPatCmt.TabIndex = 20
        Me.lblPatCmt.Text = "-"
        Me.lblPatCmt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'line
        '
        Me.line.Dock = System.Windows.Forms.DockStyle.Top
        Me.line.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.line.LngId = CType(0, Long)
        Me.line.Location = New System.Drawing.Point(0, 65)
        Me.line.Name = "line"
        Me.line.Size = New System.Drawing.Size(1079, 15)
        Me.line.TabIndex = 30
        Me.line.TabStop = False
        '
        'addFldTab
        '
        Me.addFldTab.Dock = System.Windows.Forms.DockStyle.Top
        Me.addFldTab.Location = New System.Drawing.Point(0, 20)
        Me.addFldTab.MakeHeaderFlat = False
        Me.addFldTab.Name = "addFldTab"
        Me.addFldTab.Size = New System.Drawing.Size(1079, 45)
        Me.addFldTab.TabIndex = 1
        '
        'lblAddFld
        '
        Me.lblAddFld.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblAddFld.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAddFld.LngId = CType(0, Long)
        Me.lblAddFld.Location = New System.Drawing.Point(0, 0)
        Me.lblAddFld.Name = "lblAddFld"
        Me.lblAddFld.Size = New System.Drawing.Size(1079, 20)
        Me.lblAddFld.TabIndex = 28
        Me.lblAddFld.Text = "-"
        Me.lblAddFld.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(1093, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(14, 537)
        Me.Panel3.TabIndex = 32
        '
        'frmCmt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1107, 537)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(783, 575)
        Me.Name = "frmCmt"
        Me.Text = "-"
        Me.pnlSveCncl.ResumeLayout(False)
        CType(Me.cmdSveCmt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdCancel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel7.ResumeLayout(False)
        CType(Me.cmboBoxStat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdNewCmt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        CType(Me.dataGridVwPatCmt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents pnlSveCncl As System.Windows.Forms.Panel
    Friend WithEvents rTxtBxName As IxsaLix.Controls.SipFlatTextBox
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents cmdSveCmt As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents cmdCancel As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents rTxtBxDte As IxsaLix.Controls.SipFlatTextBox
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents rTxtBxPatNo As IxsaLix.Controls.SipFlatTextBox
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents rTxtBxCmt As IxsaLix.Controls.SipFlatTextBox
    Friend WithEvents Panel15 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents cmboBoxStat As IxsaLix.Controls.SipDropDownButton
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents cmdNewCmt As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents Panel16 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents btnCmtHstr As LngSelect.LocalisedControls.Button
    Friend WithEvents rTxtBxAbst As IxsaLix.Controls.SipFlatTextBox
    Friend WithEvents lblFamCmt As LngSelect.LocalisedControls.Label
    Friend WithEvents dataGridVwPatCmt As IxsaLix.Controls.SipExtendedView
    Friend WithEvents clmnPatNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnCmtName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnCmt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnClr As IxsaLix.Controls.SipImageColumn
    Friend WithEvents clmnStat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnRem As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents clmnTme As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmnCmtId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblPatCmt As LngSelect.LocalisedControls.Label
    Friend WithEvents line As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents addFldTab As AddFldTable
    Friend WithEvents lblAddFld As LngSelect.LocalisedControls.Label

End Class
