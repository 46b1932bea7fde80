<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSegmentDetails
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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSegmentDetails))
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lblTitle = New LngSelect.LocalisedControls.Label()
        Me.lblDescription = New LngSelect.LocalisedControls.Label()
        Me.lblComment = New LngSelect.LocalisedControls.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txtComment = New IxsaLix.Controls.SipFlatTextBox()
        Me.tabCtrl = New System.Windows.Forms.TabControl()
        Me.tabGeneral = New LngSelect.LocalisedControls.TabPage()
        Me.btnOpenSearch = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lstEmailInterval = New IxsaLix.Controls.SipDropDownButton()
        Me.chkSendEmail = New LngSelect.LocalisedControls.CheckBox()
        Me.btnShowSearchList = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.lblSrchList = New LngSelect.LocalisedControls.Label()
        Me.btnSearchList = New IxsaLix.Controls.SipDropDownButton()
        Me.txtTitle = New IxsaLix.Controls.SipFlatTextBox()
        Me.txtDescription = New IxsaLix.Controls.SipFlatTextBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.tabObs = New LngSelect.LocalisedControls.TabPage()
        Me.btnHelp = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnSelectUsrObsLst = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.txtFilterLstObs = New IxsaLix.Controls.SipFlatTextBox()
        Me.lblFilter = New LngSelect.LocalisedControls.Label()
        Me.lstUsrObs = New IxsaLix.Controls.SipExtendedView()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.btnFilterLink = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.cmboBxFilter = New System.Windows.Forms.ComboBox()
        Me.lblSelFilter = New LngSelect.LocalisedControls.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.lblObsTxt = New LngSelect.LocalisedControls.Label()
        Me.tabPms = New LngSelect.LocalisedControls.TabPage()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Label2 = New LngSelect.LocalisedControls.Label()
        Me.lstUsrPms = New IxsaLix.Controls.SipExtendedView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPms = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colPmsUsrId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.txtFilterLstUsrPms = New IxsaLix.Controls.SipFlatTextBox()
        Me.Label1 = New LngSelect.LocalisedControls.Label()
        Me.btnCancel = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnOK = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.colObs = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colUsrNme = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPreNme = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNme = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colEmail = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNotify = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colUsrId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colChng = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Panel2.SuspendLayout()
        Me.tabCtrl.SuspendLayout()
        Me.tabGeneral.SuspendLayout()
        CType(Me.btnOpenSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.lstEmailInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnShowSearchList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSearchList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.txtDescription.SuspendLayout()
        Me.tabObs.SuspendLayout()
        CType(Me.btnHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSelectUsrObsLst, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        CType(Me.lstUsrObs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        CType(Me.btnFilterLink, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel6.SuspendLayout()
        Me.tabPms.SuspendLayout()
        Me.Panel7.SuspendLayout()
        CType(Me.lstUsrPms, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnOK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblTitle.LngId = 2603
        Me.lblTitle.Location = New System.Drawing.Point(7, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(147, 14)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Segment/Folder Name"
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblDescription.LngId = 65
        Me.lblDescription.Location = New System.Drawing.Point(7, 85)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(77, 14)
        Me.lblDescription.TabIndex = 2
        Me.lblDescription.Text = "Description"
        '
        'lblComment
        '
        Me.lblComment.AutoSize = True
        Me.lblComment.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblComment.LngId = 0
        Me.lblComment.Location = New System.Drawing.Point(13, 1)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Size = New System.Drawing.Size(67, 14)
        Me.lblComment.TabIndex = 2
        Me.lblComment.Text = "Comment"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txtComment)
        Me.Panel2.Controls.Add(Me.lblComment)
        Me.Panel2.Location = New System.Drawing.Point(435, 68)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(91, 68)
        Me.Panel2.TabIndex = 11
        Me.Panel2.Visible = False
        '
        'txtComment
        '
        Me.txtComment.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtComment.AutomatikScrollManagment = True
        Me.txtComment.AutoUpdateLinks = True
        Me.txtComment.BackColor = System.Drawing.SystemColors.Window
        Me.txtComment.BorderColor = System.Drawing.Color.Black
        Me.txtComment.DetectUrls = True
        Me.txtComment.DrawBorder = True
        Me.txtComment.HideSelection = False
        Me.txtComment.Location = New System.Drawing.Point(16, 17)
        Me.txtComment.Multiline = True
        Me.txtComment.Name = "txtComment"
        Me.txtComment.ReadOnly = False
        Me.txtComment.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & vbCrLf & "\viewkind4\uc1\pard\f0\fs18\par" & vbCrLf & "}" & vbCrLf
        Me.txtComment.ScrollBars = CType(2, IxsaLix.Controls.SipFlatTextBox.SipScrollBars)
        Me.txtComment.ScrollPosition = 0
        Me.txtComment.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & vbCrLf
        Me.txtComment.SelectedText = ""
        Me.txtComment.SelectionBackColor = System.Drawing.Color.White
        Me.txtComment.SelectionColor = System.Drawing.Color.Black
        Me.txtComment.SelectionFont = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComment.SelectionLength = 0
        Me.txtComment.SelectionStart = 0
        Me.txtComment.SimpleSearchEnabled = False
        Me.txtComment.Size = New System.Drawing.Size(398, 74)
        Me.txtComment.TabIndex = 3
        Me.txtComment.TextBoxWhiteBorder = 3
        '
        'tabCtrl
        '
        Me.tabCtrl.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tabCtrl.Controls.Add(Me.tabGeneral)
        Me.tabCtrl.Controls.Add(Me.tabObs)
        Me.tabCtrl.Controls.Add(Me.tabPms)
        Me.tabCtrl.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabCtrl.Location = New System.Drawing.Point(14, 12)
        Me.tabCtrl.Name = "tabCtrl"
        Me.tabCtrl.SelectedIndex = 0
        Me.tabCtrl.Size = New System.Drawing.Size(793, 425)
        Me.tabCtrl.TabIndex = 27
        '
        'tabGeneral
        '
        Me.tabGeneral.BackColor = System.Drawing.SystemColors.Control
        Me.tabGeneral.Controls.Add(Me.btnOpenSearch)
        Me.tabGeneral.Controls.Add(Me.Panel1)
        Me.tabGeneral.Controls.Add(Me.lblTitle)
        Me.tabGeneral.Controls.Add(Me.btnShowSearchList)
        Me.tabGeneral.Controls.Add(Me.lblSrchList)
        Me.tabGeneral.Controls.Add(Me.btnSearchList)
        Me.tabGeneral.Controls.Add(Me.txtTitle)
        Me.tabGeneral.Controls.Add(Me.Panel2)
        Me.tabGeneral.Controls.Add(Me.txtDescription)
        Me.tabGeneral.Controls.Add(Me.lblDescription)
        Me.tabGeneral.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.tabGeneral.LngId = 2594
        Me.tabGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tabGeneral.Name = "tabGeneral"
        Me.tabGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.tabGeneral.Size = New System.Drawing.Size(785, 399)
        Me.tabGeneral.TabIndex = 0
        Me.tabGeneral.Text = "General"
        '
        'btnOpenSearch
        '
        Me.btnOpenSearch.AllowDrag = False
        Me.btnOpenSearch.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnOpenSearch.BackColor = System.Drawing.SystemColors.Control
        Me.btnOpenSearch.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOpenSearch.ButtonStyle = CType(1024, IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnOpenSearch.ButtonText = ""
        Me.btnOpenSearch.Checked = False
        Me.btnOpenSearch.ColorStyle = CType(1, IxsaLix.Controls.Constants.Colors.ColorStyle)
        Me.btnOpenSearch.DrawEdge = True
        Me.btnOpenSearch.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnOpenSearch.FixedMStat = CType(0, IxsaLix.Controls.Constants.MouseState)
        Me.btnOpenSearch.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnOpenSearch.GlowEnabled = False
        Me.btnOpenSearch.Image = My.Resources.Resources.Plus_Loupe
        Me.btnOpenSearch.ImageAlign = CType(2, IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign)
        Me.btnOpenSearch.LngId = 0
        Me.btnOpenSearch.Location = New System.Drawing.Point(279, 345)
        Me.btnOpenSearch.Name = "btnOpenSearch"
        Me.btnOpenSearch.PaintBorder = True
        Me.btnOpenSearch.ShowFocus = True
        Me.btnOpenSearch.Size = New System.Drawing.Size(26, 20)
        Me.btnOpenSearch.TabIndex = 13
        Me.btnOpenSearch.TextAlign = CType(1, IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign)
        Me.btnOpenSearch.ToolTip = ""
        Me.btnOpenSearch.UseFixedBackColor = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.Panel1.Controls.Add(Me.lstEmailInterval)
        Me.Panel1.Controls.Add(Me.chkSendEmail)
        Me.Panel1.Location = New System.Drawing.Point(10, 278)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(605, 20)
        Me.Panel1.TabIndex = 12
        '
        'lstEmailInterval
        '
        Me.lstEmailInterval.AllowDrag = False
        Me.lstEmailInterval.BackColor = System.Drawing.SystemColors.Control
        Me.lstEmailInterval.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.lstEmailInterval.ButtonStyle = CType(1024, IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.lstEmailInterval.ButtonText = ""
        Me.lstEmailInterval.Checked = False
        Me.lstEmailInterval.CheckStyle = CType(1, IxsaLix.Controls.SipContextMenu.CheckType)
        Me.lstEmailInterval.ColorStyle = CType(1, IxsaLix.Controls.Constants.Colors.ColorStyle)
        Me.lstEmailInterval.Dock = System.Windows.Forms.DockStyle.Left
        Me.lstEmailInterval.DrawEdge = True
        Me.lstEmailInterval.DropDownStyle = CType(1, IxsaLix.Controls.SipDropDownButton.SipDropDownButtonStyle)
        Me.lstEmailInterval.FixedBackColor = System.Drawing.SystemColors.Control
        Me.lstEmailInterval.FixedMStat = CType(0, IxsaLix.Controls.Constants.MouseState)
        Me.lstEmailInterval.FixedText = False
        Me.lstEmailInterval.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstEmailInterval.GlowEnabled = False
        Me.lstEmailInterval.Image = Nothing
        Me.lstEmailInterval.ImageAlign = CType(2, IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign)
        Me.lstEmailInterval.ItemHeight = 20
        Me.lstEmailInterval.Location = New System.Drawing.Point(371, 0)
        Me.lstEmailInterval.MinimumSize = New System.Drawing.Size(23, 20)
        Me.lstEmailInterval.Name = "lstEmailInterval"
        Me.lstEmailInterval.PaintBorder = True
        Me.lstEmailInterval.SelectedItem = ""
        Me.lstEmailInterval.SelectedKey = ""
        Me.lstEmailInterval.ShowArrow = False
        Me.lstEmailInterval.ShowCheck = False
        Me.lstEmailInterval.ShowFocus = True
        Me.lstEmailInterval.ShowImage = False
        Me.lstEmailInterval.Size = New System.Drawing.Size(83, 20)
        Me.lstEmailInterval.TabIndex = 7
        Me.lstEmailInterval.TextAlign = CType(1, IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign)
        Me.lstEmailInterval.ToolTip = ""
        Me.lstEmailInterval.UseFixedBackColor = False
        '
        'chkSendEmail
        '
        Me.chkSendEmail.AutoSize = True
        Me.chkSendEmail.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkSendEmail.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkSendEmail.LngId = 228
        Me.chkSendEmail.Location = New System.Drawing.Point(0, 0)
        Me.chkSendEmail.Name = "chkSendEmail"
        Me.chkSendEmail.Size = New System.Drawing.Size(371, 20)
        Me.chkSendEmail.TabIndex = 9
        Me.chkSendEmail.Text = "Send me an email, if new patents are assigned, every:"
        Me.chkSendEmail.UseVisualStyleBackColor = True
        '
        'btnShowSearchList
        '
        Me.btnShowSearchList.AllowDrag = False
        Me.btnShowSearchList.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnShowSearchList.BackColor = System.Drawing.SystemColors.Control
        Me.btnShowSearchList.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnShowSearchList.ButtonStyle = CType(1024, IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnShowSearchList.ButtonText = ". . ."
        Me.btnShowSearchList.Checked = False
        Me.btnShowSearchList.ColorStyle = CType(1, IxsaLix.Controls.Constants.Colors.ColorStyle)
        Me.btnShowSearchList.DrawEdge = True
        Me.btnShowSearchList.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnShowSearchList.FixedMStat = CType(0, IxsaLix.Controls.Constants.MouseState)
        Me.btnShowSearchList.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnShowSearchList.GlowEnabled = False
        Me.btnShowSearchList.Image = Nothing
        Me.btnShowSearchList.ImageAlign = CType(2, IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign)
        Me.btnShowSearchList.LngId = 0
        Me.btnShowSearchList.Location = New System.Drawing.Point(232, 345)
        Me.btnShowSearchList.Name = "btnShowSearchList"
        Me.btnShowSearchList.PaintBorder = True
        Me.btnShowSearchList.ShowFocus = True
        Me.btnShowSearchList.Size = New System.Drawing.Size(41, 20)
        Me.btnShowSearchList.TabIndex = 7
        Me.btnShowSearchList.Text = ". . ."
        Me.btnShowSearchList.TextAlign = CType(1, IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign)
        Me.btnShowSearchList.ToolTip = ""
        Me.btnShowSearchList.UseFixedBackColor = False
        '
        'lblSrchList
        '
        Me.lblSrchList.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.lblSrchList.AutoSize = True
        Me.lblSrchList.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblSrchList.LngId = 2604
        Me.lblSrchList.Location = New System.Drawing.Point(7, 320)
        Me.lblSrchList.Name = "lblSrchList"
        Me.lblSrchList.Size = New System.Drawing.Size(216, 14)
        Me.lblSrchList.TabIndex = 8
        Me.lblSrchList.Text = "select search for monitoring/alert"
        '
        'btnSearchList
        '
        Me.btnSearchList.AllowDrag = False
        Me.btnSearchList.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnSearchList.BackColor = System.Drawing.SystemColors.Control
        Me.btnSearchList.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSearchList.ButtonStyle = CType(1024, IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnSearchList.ButtonText = ""
        Me.btnSearchList.Checked = False
        Me.btnSearchList.CheckStyle = CType(1, IxsaLix.Controls.SipContextMenu.CheckType)
        Me.btnSearchList.ColorStyle = CType(1, IxsaLix.Controls.Constants.Colors.ColorStyle)
        Me.btnSearchList.DrawEdge = True
        Me.btnSearchList.DropDownStyle = CType(1, IxsaLix.Controls.SipDropDownButton.SipDropDownButtonStyle)
        Me.btnSearchList.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnSearchList.FixedMStat = CType(0, IxsaLix.Controls.Constants.MouseState)
        Me.btnSearchList.FixedText = False
        Me.btnSearchList.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearchList.GlowEnabled = False
        Me.btnSearchList.Image = Nothing
        Me.btnSearchList.ImageAlign = CType(2, IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign)
        Me.btnSearchList.ItemHeight = 20
        Me.btnSearchList.Location = New System.Drawing.Point(10, 345)
        Me.btnSearchList.MinimumSize = New System.Drawing.Size(23, 20)
        Me.btnSearchList.Name = "btnSearchList"
        Me.btnSearchList.PaintBorder = True
        Me.btnSearchList.SelectedItem = ""
        Me.btnSearchList.SelectedKey = ""
        Me.btnSearchList.ShowArrow = False
        Me.btnSearchList.ShowCheck = False
        Me.btnSearchList.ShowFocus = True
        Me.btnSearchList.ShowImage = False
        Me.btnSearchList.Size = New System.Drawing.Size(215, 20)
        Me.btnSearchList.TabIndex = 6
        Me.btnSearchList.TextAlign = CType(1, IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign)
        Me.btnSearchList.ToolTip = ""
        Me.btnSearchList.UseFixedBackColor = False
        '
        'txtTitle
        '
        Me.txtTitle.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtTitle.AutomatikScrollManagment = True
        Me.txtTitle.AutoUpdateLinks = True
        Me.txtTitle.BackColor = System.Drawing.SystemColors.Window
        Me.txtTitle.BorderColor = System.Drawing.Color.Black
        Me.txtTitle.DetectUrls = True
        Me.txtTitle.DrawBorder = True
        Me.txtTitle.HideSelection = False
        Me.txtTitle.Location = New System.Drawing.Point(7, 38)
        Me.txtTitle.Multiline = True
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.ReadOnly = False
        Me.txtTitle.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & vbCrLf & "\viewkind4\uc1\pard\f0\fs18\par" & vbCrLf & "}" & vbCrLf
        Me.txtTitle.ScrollBars = CType(2, IxsaLix.Controls.SipFlatTextBox.SipScrollBars)
        Me.txtTitle.ScrollPosition = 0
        Me.txtTitle.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & vbCrLf
        Me.txtTitle.SelectedText = ""
        Me.txtTitle.SelectionBackColor = System.Drawing.Color.White
        Me.txtTitle.SelectionColor = System.Drawing.Color.Black
        Me.txtTitle.SelectionFont = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTitle.SelectionLength = 0
        Me.txtTitle.SelectionStart = 0
        Me.txtTitle.SimpleSearchEnabled = False
        Me.txtTitle.Size = New System.Drawing.Size(770, 24)
        Me.txtTitle.TabIndex = 1
        Me.txtTitle.TextBoxWhiteBorder = 3
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtDescription.AutomatikScrollManagment = True
        Me.txtDescription.AutoUpdateLinks = True
        Me.txtDescription.BackColor = System.Drawing.SystemColors.Window
        Me.txtDescription.BorderColor = System.Drawing.Color.Black
        Me.txtDescription.Controls.Add(Me.ComboBox1)
        Me.txtDescription.DetectUrls = True
        Me.txtDescription.DrawBorder = True
        Me.txtDescription.HideSelection = False
        Me.txtDescription.Location = New System.Drawing.Point(10, 101)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ReadOnly = False
        Me.txtDescription.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & vbCrLf & "\viewkind4\uc1\pard\f0\fs18\par" & vbCrLf & "}" & vbCrLf
        Me.txtDescription.ScrollBars = CType(2, IxsaLix.Controls.SipFlatTextBox.SipScrollBars)
        Me.txtDescription.ScrollPosition = 0
        Me.txtDescription.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & vbCrLf
        Me.txtDescription.SelectedText = ""
        Me.txtDescription.SelectionBackColor = System.Drawing.Color.White
        Me.txtDescription.SelectionColor = System.Drawing.Color.Black
        Me.txtDescription.SelectionFont = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescription.SelectionLength = 0
        Me.txtDescription.SelectionStart = 0
        Me.txtDescription.SimpleSearchEnabled = False
        Me.txtDescription.Size = New System.Drawing.Size(766, 147)
        Me.txtDescription.TabIndex = 3
        Me.txtDescription.TextBoxWhiteBorder = 3
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(241, 108)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(121, 22)
        Me.ComboBox1.TabIndex = 2
        '
        'tabObs
        '
        Me.tabObs.BackColor = System.Drawing.SystemColors.Control
        Me.tabObs.Controls.Add(Me.btnHelp)
        Me.tabObs.Controls.Add(Me.btnSelectUsrObsLst)
        Me.tabObs.Controls.Add(Me.Panel4)
        Me.tabObs.Controls.Add(Me.lstUsrObs)
        Me.tabObs.Controls.Add(Me.Panel5)
        Me.tabObs.Controls.Add(Me.Panel6)
        Me.tabObs.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.tabObs.LngId = 2597
        Me.tabObs.Location = New System.Drawing.Point(4, 22)
        Me.tabObs.Name = "tabObs"
        Me.tabObs.Padding = New System.Windows.Forms.Padding(3)
        Me.tabObs.Size = New System.Drawing.Size(785, 399)
        Me.tabObs.TabIndex = 1
        Me.tabObs.Text = "Legal Status/ Family Monitoring"
        '
        'btnHelp
        '
        Me.btnHelp.AllowDrag = False
        Me.btnHelp.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnHelp.ButtonStyle = CType(1024, IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnHelp.ButtonText = "?"
        Me.btnHelp.Checked = False
        Me.btnHelp.ColorStyle = CType(1, IxsaLix.Controls.Constants.Colors.ColorStyle)
        Me.btnHelp.DrawEdge = True
        Me.btnHelp.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.FixedMStat = CType(0, IxsaLix.Controls.Constants.MouseState)
        Me.btnHelp.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHelp.ForeColor = System.Drawing.Color.Blue
        Me.btnHelp.GlowEnabled = False
        Me.btnHelp.Image = Nothing
        Me.btnHelp.ImageAlign = CType(2, IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign)
        Me.btnHelp.LngId = 0
        Me.btnHelp.Location = New System.Drawing.Point(760, 3)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.PaintBorder = True
        Me.btnHelp.ShowFocus = True
        Me.btnHelp.Size = New System.Drawing.Size(22, 20)
        Me.btnHelp.TabIndex = 37
        Me.btnHelp.Text = "?"
        Me.btnHelp.TextAlign = CType(1, IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign)
        Me.btnHelp.ToolTip = ""
        Me.btnHelp.UseFixedBackColor = False
        '
        'btnSelectUsrObsLst
        '
        Me.btnSelectUsrObsLst.AllowDrag = False
        Me.btnSelectUsrObsLst.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.btnSelectUsrObsLst.BackColor = System.Drawing.SystemColors.Control
        Me.btnSelectUsrObsLst.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSelectUsrObsLst.ButtonStyle = CType(1024, IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnSelectUsrObsLst.ButtonText = "2607"
        Me.btnSelectUsrObsLst.Checked = False
        Me.btnSelectUsrObsLst.ColorStyle = CType(1, IxsaLix.Controls.Constants.Colors.ColorStyle)
        Me.btnSelectUsrObsLst.DrawEdge = True
        Me.btnSelectUsrObsLst.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnSelectUsrObsLst.FixedMStat = CType(0, IxsaLix.Controls.Constants.MouseState)
        Me.btnSelectUsrObsLst.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelectUsrObsLst.GlowEnabled = False
        Me.btnSelectUsrObsLst.Image = Nothing
        Me.btnSelectUsrObsLst.ImageAlign = CType(2, IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign)
        Me.btnSelectUsrObsLst.LngId = 2607
        Me.btnSelectUsrObsLst.Location = New System.Drawing.Point(9, 373)
        Me.btnSelectUsrObsLst.Name = "btnSelectUsrObsLst"
        Me.btnSelectUsrObsLst.PaintBorder = True
        Me.btnSelectUsrObsLst.ShowFocus = True
        Me.btnSelectUsrObsLst.Size = New System.Drawing.Size(125, 20)
        Me.btnSelectUsrObsLst.TabIndex = 5
        Me.btnSelectUsrObsLst.Text = "Unselect All"
        Me.btnSelectUsrObsLst.TextAlign = CType(1, IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign)
        Me.btnSelectUsrObsLst.ToolTip = ""
        Me.btnSelectUsrObsLst.UseFixedBackColor = False
        '
        'Panel4
        '
        Me.Panel4.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel4.Controls.Add(Me.txtFilterLstObs)
        Me.Panel4.Controls.Add(Me.lblFilter)
        Me.Panel4.Location = New System.Drawing.Point(9, 175)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(764, 56)
        Me.Panel4.TabIndex = 32
        '
        'txtFilterLstObs
        '
        Me.txtFilterLstObs.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtFilterLstObs.AutomatikScrollManagment = True
        Me.txtFilterLstObs.AutoUpdateLinks = True
        Me.txtFilterLstObs.BackColor = System.Drawing.SystemColors.Window
        Me.txtFilterLstObs.BorderColor = System.Drawing.Color.Gray
        Me.txtFilterLstObs.DetectUrls = True
        Me.txtFilterLstObs.DrawBorder = True
        Me.txtFilterLstObs.HideSelection = False
        Me.txtFilterLstObs.Location = New System.Drawing.Point(3, 33)
        Me.txtFilterLstObs.Multiline = True
        Me.txtFilterLstObs.Name = "txtFilterLstObs"
        Me.txtFilterLstObs.ReadOnly = False
        Me.txtFilterLstObs.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & vbCrLf & "\viewkind4\uc1\pard\f0\fs18\par" & vbCrLf & "}" & vbCrLf
        Me.txtFilterLstObs.ScrollBars = CType(0, IxsaLix.Controls.SipFlatTextBox.SipScrollBars)
        Me.txtFilterLstObs.ScrollPosition = 0
        Me.txtFilterLstObs.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & vbCrLf
        Me.txtFilterLstObs.SelectedText = ""
        Me.txtFilterLstObs.SelectionBackColor = System.Drawing.Color.White
        Me.txtFilterLstObs.SelectionColor = System.Drawing.Color.Black
        Me.txtFilterLstObs.SelectionFont = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFilterLstObs.SelectionLength = 0
        Me.txtFilterLstObs.SelectionStart = 0
        Me.txtFilterLstObs.SimpleSearchEnabled = False
        Me.txtFilterLstObs.Size = New System.Drawing.Size(757, 20)
        Me.txtFilterLstObs.TabIndex = 30
        Me.txtFilterLstObs.TextBoxWhiteBorder = 3
        '
        'lblFilter
        '
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblFilter.LngId = 2599
        Me.lblFilter.Location = New System.Drawing.Point(3, 8)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(96, 14)
        Me.lblFilter.TabIndex = 29
        Me.lblFilter.Text = "Find recipient:"
        '
        'lstUsrObs
        '
        Me.lstUsrObs.AllowUserToAddRows = False
        Me.lstUsrObs.AllowUserToDeleteRows = False
        Me.lstUsrObs.AllowUserToResizeRows = False
        Me.lstUsrObs.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.lstUsrObs.AutoResizeCols = True
        Me.lstUsrObs.BackgroundColor = System.Drawing.Color.White
        Me.lstUsrObs.BorderColor = System.Drawing.Color.Gray
        Me.lstUsrObs.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstUsrObs.ColorGradientSelection = True
        Me.lstUsrObs.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.lstUsrObs.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colObs, Me.colUsrNme, Me.colPreNme, Me.colNme, Me.colEmail, Me.colNotify, Me.colUsrId, Me.colChng})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 9.0!)
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstUsrObs.DefaultCellStyle = DataGridViewCellStyle1
        Me.lstUsrObs.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstUsrObs.GridColor = System.Drawing.Color.White
        Me.lstUsrObs.Location = New System.Drawing.Point(9, 237)
        Me.lstUsrObs.MultiSelect = False
        Me.lstUsrObs.Name = "lstUsrObs"
        Me.lstUsrObs.ResizeColumn = 4
        Me.lstUsrObs.RowHeadersVisible = False
        Me.lstUsrObs.RowHeight = 20
        Me.lstUsrObs.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lstUsrObs.ScrollPosition = 0
        Me.lstUsrObs.SelectedKeys = CType(resources.GetObject("lstUsrObs.SelectedKeys"), System.Collections.ArrayList)
        Me.lstUsrObs.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstUsrObs.ShowSubText = False
        Me.lstUsrObs.Size = New System.Drawing.Size(764, 130)
        Me.lstUsrObs.SubTextEndColumn = 0
        Me.lstUsrObs.SubTextHeight = 0
        Me.lstUsrObs.SubTextMultiline = False
        Me.lstUsrObs.SubTextPositionY = 0
        Me.lstUsrObs.SubTextStartColumn = 0
        Me.lstUsrObs.TabIndex = 28
        Me.lstUsrObs.VariantRowMarking = False
        '
        'Panel5
        '
        Me.Panel5.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel5.Controls.Add(Me.btnFilterLink)
        Me.Panel5.Controls.Add(Me.cmboBxFilter)
        Me.Panel5.Controls.Add(Me.lblSelFilter)
        Me.Panel5.Location = New System.Drawing.Point(9, 105)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(764, 64)
        Me.Panel5.TabIndex = 38
        '
        'btnFilterLink
        '
        Me.btnFilterLink.AllowDrag = False
        Me.btnFilterLink.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.btnFilterLink.BackColor = System.Drawing.SystemColors.Control
        Me.btnFilterLink.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnFilterLink.ButtonStyle = CType(1024, IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnFilterLink.ButtonText = "2601"
        Me.btnFilterLink.Checked = False
        Me.btnFilterLink.ColorStyle = CType(1, IxsaLix.Controls.Constants.Colors.ColorStyle)
        Me.btnFilterLink.DrawEdge = True
        Me.btnFilterLink.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnFilterLink.FixedMStat = CType(0, IxsaLix.Controls.Constants.MouseState)
        Me.btnFilterLink.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFilterLink.GlowEnabled = False
        Me.btnFilterLink.Image = Nothing
        Me.btnFilterLink.ImageAlign = CType(2, IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign)
        Me.btnFilterLink.LngId = 2601
        Me.btnFilterLink.Location = New System.Drawing.Point(389, 37)
        Me.btnFilterLink.Name = "btnFilterLink"
        Me.btnFilterLink.PaintBorder = True
        Me.btnFilterLink.ShowFocus = True
        Me.btnFilterLink.Size = New System.Drawing.Size(371, 20)
        Me.btnFilterLink.TabIndex = 38
        Me.btnFilterLink.Text = "Add new, edit or delete existing filter."
        Me.btnFilterLink.TextAlign = CType(1, IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign)
        Me.btnFilterLink.ToolTip = ""
        Me.btnFilterLink.UseFixedBackColor = False
        '
        'cmboBxFilter
        '
        Me.cmboBxFilter.FormattingEnabled = True
        Me.cmboBxFilter.Location = New System.Drawing.Point(3, 36)
        Me.cmboBxFilter.Name = "cmboBxFilter"
        Me.cmboBxFilter.Size = New System.Drawing.Size(376, 22)
        Me.cmboBxFilter.TabIndex = 34
        '
        'lblSelFilter
        '
        Me.lblSelFilter.AutoSize = True
        Me.lblSelFilter.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblSelFilter.LngId = 2600
        Me.lblSelFilter.Location = New System.Drawing.Point(0, 10)
        Me.lblSelFilter.Name = "lblSelFilter"
        Me.lblSelFilter.Size = New System.Drawing.Size(439, 14)
        Me.lblSelFilter.TabIndex = 35
        Me.lblSelFilter.Text = "Selection predefined legal status or patent family monitoring folders."
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.lblObsTxt)
        Me.Panel6.Location = New System.Drawing.Point(9, 17)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(764, 85)
        Me.Panel6.TabIndex = 39
        '
        'lblObsTxt
        '
        Me.lblObsTxt.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.lblObsTxt.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblObsTxt.LngId = 2598
        Me.lblObsTxt.Location = New System.Drawing.Point(0, 0)
        Me.lblObsTxt.Name = "lblObsTxt"
        Me.lblObsTxt.Size = New System.Drawing.Size(764, 85)
        Me.lblObsTxt.TabIndex = 36
        Me.lblObsTxt.Text = resources.GetString("lblObsTxt.Text")
        '
        'tabPms
        '
        Me.tabPms.BackColor = System.Drawing.SystemColors.Control
        Me.tabPms.Controls.Add(Me.Panel7)
        Me.tabPms.Controls.Add(Me.lstUsrPms)
        Me.tabPms.Controls.Add(Me.Panel3)
        Me.tabPms.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.tabPms.LngId = 1051
        Me.tabPms.Location = New System.Drawing.Point(4, 22)
        Me.tabPms.Name = "tabPms"
        Me.tabPms.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPms.Size = New System.Drawing.Size(785, 399)
        Me.tabPms.TabIndex = 2
        Me.tabPms.Text = "Permission"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Label2)
        Me.Panel7.Location = New System.Drawing.Point(6, 17)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(773, 51)
        Me.Panel7.TabIndex = 33
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Label2.LngId = 0
        Me.Label2.Location = New System.Drawing.Point(3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(147, 14)
        Me.Label2.TabIndex = 32
        Me.Label2.Text = "text 1 2 3 introduction"
        '
        'lstUsrPms
        '
        Me.lstUsrPms.AllowUserToAddRows = False
        Me.lstUsrPms.AllowUserToDeleteRows = False
        Me.lstUsrPms.AllowUserToResizeRows = False
        Me.lstUsrPms.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lstUsrPms.AutoResizeCols = True
        Me.lstUsrPms.BackgroundColor = System.Drawing.Color.White
        Me.lstUsrPms.BorderColor = System.Drawing.Color.Gray
        Me.lstUsrPms.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstUsrPms.ColorGradientSelection = True
        Me.lstUsrPms.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.lstUsrPms.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.colPms, Me.colPmsUsrId})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Verdana", 9.0!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.lstUsrPms.DefaultCellStyle = DataGridViewCellStyle2
        Me.lstUsrPms.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.lstUsrPms.GridColor = System.Drawing.Color.White
        Me.lstUsrPms.Location = New System.Drawing.Point(6, 123)
        Me.lstUsrPms.MultiSelect = False
        Me.lstUsrPms.Name = "lstUsrPms"
        Me.lstUsrPms.ResizeColumn = 4
        Me.lstUsrPms.RowHeadersVisible = False
        Me.lstUsrPms.RowHeight = 20
        Me.lstUsrPms.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lstUsrPms.ScrollPosition = 0
        Me.lstUsrPms.SelectedKeys = CType(resources.GetObject("lstUsrPms.SelectedKeys"), System.Collections.ArrayList)
        Me.lstUsrPms.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.lstUsrPms.ShowSubText = False
        Me.lstUsrPms.Size = New System.Drawing.Size(773, 247)
        Me.lstUsrPms.SubTextEndColumn = 0
        Me.lstUsrPms.SubTextHeight = 0
        Me.lstUsrPms.SubTextMultiline = False
        Me.lstUsrPms.SubTextPositionY = 0
        Me.lstUsrPms.SubTextStartColumn = 0
        Me.lstUsrPms.TabIndex = 28
        Me.lstUsrPms.VariantRowMarking = False
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 20
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 140
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 20
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 120
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.MinimumWidth = 20
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 140
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "E-Mail"
        Me.DataGridViewTextBoxColumn4.MinimumWidth = 20
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 180
        '
        'colPms
        '
        Me.colPms.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colPms.Name = "colPms"
        Me.colPms.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colPms.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'colPmsUsrId
        '
        Me.colPmsUsrId.HeaderText = "userId"
        Me.colPmsUsrId.Name = "colPmsUsrId"
        Me.colPmsUsrId.Visible = False
        '
        'Panel3
        '
        Me.Panel3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Panel3.Controls.Add(Me.txtFilterLstUsrPms)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Location = New System.Drawing.Point(6, 67)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(773, 50)
        Me.Panel3.TabIndex = 31
        '
        'txtFilterLstUsrPms
        '
        Me.txtFilterLstUsrPms.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtFilterLstUsrPms.AutomatikScrollManagment = True
        Me.txtFilterLstUsrPms.AutoUpdateLinks = True
        Me.txtFilterLstUsrPms.BackColor = System.Drawing.SystemColors.Window
        Me.txtFilterLstUsrPms.BorderColor = System.Drawing.Color.Gray
        Me.txtFilterLstUsrPms.DetectUrls = True
        Me.txtFilterLstUsrPms.DrawBorder = True
        Me.txtFilterLstUsrPms.HideSelection = False
        Me.txtFilterLstUsrPms.Location = New System.Drawing.Point(3, 20)
        Me.txtFilterLstUsrPms.Multiline = True
        Me.txtFilterLstUsrPms.Name = "txtFilterLstUsrPms"
        Me.txtFilterLstUsrPms.ReadOnly = False
        Me.txtFilterLstUsrPms.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & vbCrLf & "\viewkind4\uc1\pard\f0\fs18\par" & vbCrLf & "}" & vbCrLf
        Me.txtFilterLstUsrPms.ScrollBars = CType(0, IxsaLix.Controls.SipFlatTextBox.SipScrollBars)
        Me.txtFilterLstUsrPms.ScrollPosition = 0
        Me.txtFilterLstUsrPms.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & vbCrLf
        Me.txtFilterLstUsrPms.SelectedText = ""
        Me.txtFilterLstUsrPms.SelectionBackColor = System.Drawing.Color.White
        Me.txtFilterLstUsrPms.SelectionColor = System.Drawing.Color.Black
        Me.txtFilterLstUsrPms.SelectionFont = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFilterLstUsrPms.SelectionLength = 0
        Me.txtFilterLstUsrPms.SelectionStart = 0
        Me.txtFilterLstUsrPms.SimpleSearchEnabled = False
        Me.txtFilterLstUsrPms.Size = New System.Drawing.Size(766, 20)
        Me.txtFilterLstUsrPms.TabIndex = 30
        Me.txtFilterLstUsrPms.TextBoxWhiteBorder = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.LngId = 0
        Me.Label1.Location = New System.Drawing.Point(3, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "filter"
        '
        'btnCancel
        '
        Me.btnCancel.AllowDrag = False
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnCancel.ButtonStyle = CType(1024, IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnCancel.ButtonText = "Cancel"
        Me.btnCancel.Checked = False
        Me.btnCancel.ColorStyle = CType(1, IxsaLix.Controls.Constants.Colors.ColorStyle)
        Me.btnCancel.DrawEdge = True
        Me.btnCancel.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.FixedMStat = CType(0, IxsaLix.Controls.Constants.MouseState)
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.GlowEnabled = False
        Me.btnCancel.Image = Nothing
        Me.btnCancel.ImageAlign = CType(2, IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign)
        Me.btnCancel.LngId = 24
        Me.btnCancel.Location = New System.Drawing.Point(295, 447)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.PaintBorder = True
        Me.btnCancel.ShowFocus = True
        Me.btnCancel.Size = New System.Drawing.Size(91, 20)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TextAlign = CType(1, IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign)
        Me.btnCancel.ToolTip = ""
        Me.btnCancel.UseFixedBackColor = False
        '
        'btnOK
        '
        Me.btnOK.AllowDrag = False
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOK.ButtonStyle = CType(1024, IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle)
        Me.btnOK.ButtonText = "OK"
        Me.btnOK.Checked = False
        Me.btnOK.ColorStyle = CType(1, IxsaLix.Controls.Constants.Colors.ColorStyle)
        Me.btnOK.DrawEdge = True
        Me.btnOK.FixedBackColor = System.Drawing.SystemColors.Control
        Me.btnOK.FixedMStat = CType(0, IxsaLix.Controls.Constants.MouseState)
        Me.btnOK.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.GlowEnabled = False
        Me.btnOK.Image = Nothing
        Me.btnOK.ImageAlign = CType(2, IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign)
        Me.btnOK.LngId = 0
        Me.btnOK.Location = New System.Drawing.Point(433, 447)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.PaintBorder = True
        Me.btnOK.ShowFocus = True
        Me.btnOK.Size = New System.Drawing.Size(91, 20)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.TextAlign = CType(1, IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign)
        Me.btnOK.ToolTip = ""
        Me.btnOK.UseFixedBackColor = False
        '
        'colObs
        '
        Me.colObs.HeaderText = ""
        Me.colObs.Name = "colObs"
        Me.colObs.Width = 50
        '
        'colUsrNme
        '
        Me.colUsrNme.MinimumWidth = 20
        Me.colUsrNme.Name = "colUsrNme"
        Me.colUsrNme.Width = 120
        '
        'colPreNme
        '
        Me.colPreNme.MinimumWidth = 20
        Me.colPreNme.Name = "colPreNme"
        '
        'colNme
        '
        Me.colNme.MinimumWidth = 20
        Me.colNme.Name = "colNme"
        Me.colNme.Width = 120
        '
        'colEmail
        '
        Me.colEmail.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colEmail.HeaderText = "E-Mail"
        Me.colEmail.MinimumWidth = 20
        Me.colEmail.Name = "colEmail"
        '
        'colNotify
        '
        Me.colNotify.MinimumWidth = 20
        Me.colNotify.Name = "colNotify"
        Me.colNotify.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colNotify.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colNotify.Width = 128
        '
        'colUsrId
        '
        Me.colUsrId.HeaderText = "usrId"
        Me.colUsrId.Name = "colUsrId"
        Me.colUsrId.Visible = False
        '
        'colChng
        '
        Me.colChng.HeaderText = "chng"
        Me.colChng.Name = "colChng"
        Me.colChng.Visible = False
        '
        'FormSegmentDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(818, 479)
        Me.Controls.Add(Me.tabCtrl)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(834, 517)
        Me.Name = "FormSegmentDetails"
        Me.Text = "Segment Details"
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.tabCtrl.ResumeLayout(False)
        Me.tabGeneral.ResumeLayout(False)
        Me.tabGeneral.PerformLayout()
        CType(Me.btnOpenSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.lstEmailInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnShowSearchList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSearchList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.txtDescription.ResumeLayout(False)
        Me.tabObs.ResumeLayout(False)
        CType(Me.btnHelp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSelectUsrObsLst, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.lstUsrObs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        CType(Me.btnFilterLink, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        Me.tabPms.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        CType(Me.lstUsrPms, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnOK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblTitle As LngSelect.LocalisedControls.Label
    Friend WithEvents txtTitle As IxsaLix.Controls.SipFlatTextBox
    Friend WithEvents txtDescription As IxsaLix.Controls.SipFlatTextBox
    Friend WithEvents lblDescription As LngSelect.LocalisedControls.Label
    Friend WithEvents txtComment As IxsaLix.Controls.SipFlatTextBox
    Friend WithEvents lblComment As LngSelect.LocalisedControls.Label
    Friend WithEvents btnOK As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnCancel As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnSearchList As IxsaLix.Controls.SipDropDownButton
    Friend WithEvents btnShowSearchList As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents tabCtrl As System.Windows.Forms.TabControl
    Friend WithEvents tabGeneral As LngSelect.LocalisedControls.TabPage
    Friend WithEvents tabObs As LngSelect.LocalisedControls.TabPage
    Friend WithEvents lblSrchList As LngSelect.LocalisedControls.Label
    Friend WithEvents tabPms As LngSelect.LocalisedControls.TabPage
    Friend WithEvents txtFilterLstObs As IxsaLix.Controls.SipFlatTextBox
    Friend WithEvents lblFilter As LngSelect.LocalisedControls.Label
    Friend WithEvents lstUsrObs As IxsaLix.Controls.SipExtendedView
    Friend WithEvents txtFilterLstUsrPms As IxsaLix.Controls.SipFlatTextBox
    Friend WithEvents Label1 As LngSelect.LocalisedControls.Label
    Friend WithEvents lstUsrPms As IxsaLix.Controls.SipExtendedView
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lblSelFilter As LngSelect.LocalisedControls.Label
    Friend WithEvents cmboBxFilter As System.Windows.Forms.ComboBox
    Friend WithEvents lblObsTxt As LngSelect.LocalisedControls.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lstEmailInterval As IxsaLix.Controls.SipDropDownButton
    Friend WithEvents chkSendEmail As LngSelect.LocalisedControls.CheckBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents btnSelectUsrObsLst As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnFilterLink As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnHelp As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As LngSelect.LocalisedControls.Label
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents colPms As DataGridViewComboBoxColumn
    Friend WithEvents colPmsUsrId As DataGridViewTextBoxColumn
    Friend WithEvents btnOpenSearch As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents colObs As DataGridViewCheckBoxColumn
    Friend WithEvents colUsrNme As DataGridViewTextBoxColumn
    Friend WithEvents colPreNme As DataGridViewTextBoxColumn
    Friend WithEvents colNme As DataGridViewTextBoxColumn
    Friend WithEvents colEmail As DataGridViewTextBoxColumn
    Friend WithEvents colNotify As DataGridViewCheckBoxColumn
    Friend WithEvents colUsrId As DataGridViewTextBoxColumn
    Friend WithEvents colChng As DataGridViewCheckBoxColumn
End Class
