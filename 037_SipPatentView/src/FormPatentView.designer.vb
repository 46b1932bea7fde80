Partial Class FormPatentView
    Inherits IxsaLix.Forms.SipSimpleForm

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.tableLayoutMain = New System.Windows.Forms.TableLayoutPanel()
        Me.tableLayoutActions = New System.Windows.Forms.TableLayoutPanel()
        Me.btnSendPerEMail = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnDocComment = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.HostLoadingCircle = New System.Windows.Forms.Integration.ElementHost()
        Me.LoadingCircleTrans = New WPFCommon.LoadingCircle()
        Me.btnHLMenu = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnFTLG = New IxsaLix.Controls.SipDropDownButton()
        Me.btnKeywordsMenu = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.picDocLink = New System.Windows.Forms.PictureBox()
        Me.picDownloadPdf = New System.Windows.Forms.PictureBox()
        Me.picLegStat = New System.Windows.Forms.PictureBox()
        Me.txtDocNo = New LngSelect.LocalisedControls.Label()
        Me.pnlDocNoIco = New System.Windows.Forms.PictureBox()
        Me.tableLayoutMenu = New System.Windows.Forms.TableLayoutPanel()
        Me.ToolsToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripDropDownButtonControl()
        Me.ViewToolStripMenuItem = New LngSelect.LocalisedControls.ToolStripDropDownButtonControl()
        Me.txtPatentInfo = New IxsaLix.Controls.SipFlatTextBox()
        Me.tableLayoutFiledPub = New System.Windows.Forms.TableLayoutPanel()
        Me.lblFiled = New LngSelect.LocalisedControls.Label()
        Me.txtPublished = New System.Windows.Forms.RichTextBox()
        Me.lblPub = New LngSelect.LocalisedControls.Label()
        Me.txtFiled = New System.Windows.Forms.RichTextBox()
        Me.tableLayoutOppIpc = New System.Windows.Forms.TableLayoutPanel()
        Me.lblIpc = New LngSelect.LocalisedControls.Label()
        Me.lstCpc = New LngSelect.LocalisedControls.ToolStripDropDownButtonControl()
        Me.txtOpposition = New System.Windows.Forms.RichTextBox()
        Me.btnIPCToSarch = New LngSelect.LocalisedControls.ToolStripButtonControl()
        Me.lstIpc = New LngSelect.LocalisedControls.ToolStripDropDownButtonControl()
        Me.lblOpposition = New LngSelect.LocalisedControls.Label()
        Me.tableLayoutAppInv = New System.Windows.Forms.TableLayoutPanel()
        Me.btnInvToSarch = New LngSelect.LocalisedControls.ToolStripButtonControl()
        Me.lstInventor = New LngSelect.LocalisedControls.ToolStripDropDownButtonControl()
        Me.btnAppToSarch = New LngSelect.LocalisedControls.ToolStripButtonControl()
        Me.lstApplicant = New LngSelect.LocalisedControls.ToolStripDropDownButtonControl()
        Me.lblApplicant = New LngSelect.LocalisedControls.Label()
        Me.lblInventor = New LngSelect.LocalisedControls.Label()
        Me.splitDocCmt = New System.Windows.Forms.Splitter()
        Me.pnlDocCmt = New System.Windows.Forms.Panel()
        Me.pnlDocCmtTxtBtn = New System.Windows.Forms.Panel()
        Me.txtDocCmt = New IxsaLix.Controls.SipFlatTextBox()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.pnlDocCmtButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnCnclDocCmt = New LngSelect.LocalisedControls.ToolStripButtonControl()
        Me.btnSaveDocCmt = New LngSelect.LocalisedControls.ToolStripButtonControl()
        Me.lblTranslateTo = New LngSelect.LocalisedControls.Label()
        Me.lblDocCmt = New LngSelect.LocalisedControls.Label()
        Me.tabAddFld = New CommentHistory.AddFldTable()
        Me.lblAddFldTab = New LngSelect.LocalisedControls.Label()
        Me.mnuLine = New System.Windows.Forms.Panel()
        Me.pnlTopRight = New System.Windows.Forms.Panel()
        Me.splitRight = New System.Windows.Forms.SplitContainer()
        Me.picImage = New IxsaLix.Controls.MultipageImage()
        Me.prgImg = New IxsaLix.Controls.SipProgressBar()
        Me.picMosaic = New IxsaLix.Controls.MosaicView()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.pnlBottomBar = New System.Windows.Forms.Panel()
        Me.btnShowDocCmt = New LngSelect.LocalisedControls.ToolStripButtonControl()
        Me.btnCheck = New LngSelect.LocalisedControls.ToolStripButtonControl()
        Me.btnUp = New LngSelect.LocalisedControls.ToolStripButtonControl()
        Me.btnDown = New LngSelect.LocalisedControls.ToolStripButtonControl()
        Me.btnSep1 = New LngSelect.LocalisedControls.ToolStripButtonControl()
        Me.btnNotRel = New LngSelect.LocalisedControls.ToolStripButtonControl()
        Me.btnRead = New LngSelect.LocalisedControls.ToolStripButtonControl()
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.btnTranslation = New LngSelect.LocalisedControls.SipSimpleButton()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.tableLayoutMain.SuspendLayout()
        Me.tableLayoutActions.SuspendLayout()
        CType(Me.btnSendPerEMail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnDocComment, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnHLMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnFTLG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnKeywordsMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDocLink, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDownloadPdf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLegStat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlDocNoIco, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tableLayoutMenu.SuspendLayout()
        CType(Me.ToolsToolStripMenuItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ViewToolStripMenuItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tableLayoutFiledPub.SuspendLayout()
        Me.tableLayoutOppIpc.SuspendLayout()
        CType(Me.lstCpc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnIPCToSarch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstIpc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tableLayoutAppInv.SuspendLayout()
        CType(Me.btnInvToSarch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstInventor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnAppToSarch, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstApplicant, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDocCmt.SuspendLayout()
        Me.pnlDocCmtTxtBtn.SuspendLayout()
        Me.Panel17.SuspendLayout()
        CType(Me.btnCnclDocCmt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSaveDocCmt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTopRight.SuspendLayout()
        CType(Me.splitRight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitRight.Panel1.SuspendLayout()
        Me.splitRight.Panel2.SuspendLayout()
        Me.splitRight.SuspendLayout()
        Me.pnlBottomBar.SuspendLayout()
        CType(Me.btnShowDocCmt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSep1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnNotRel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnRead, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnTranslation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'splitMain
        '
        Me.splitMain.BackColor = System.Drawing.Color.White
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(6, 0)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.tableLayoutMain)
        Me.splitMain.Panel1.Controls.Add(Me.splitDocCmt)
        Me.splitMain.Panel1.Controls.Add(Me.pnlDocCmt)
        Me.splitMain.Panel1.Controls.Add(Me.mnuLine)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.pnlTopRight)
        Me.splitMain.Size = New System.Drawing.Size(1117, 751)
        Me.splitMain.SplitterDistance = 745
        Me.splitMain.SplitterWidth = 5
        Me.splitMain.TabIndex = 21
        '
        'tableLayoutMain
        '
        Me.tableLayoutMain.ColumnCount = 1
        Me.tableLayoutMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutMain.Controls.Add(Me.tableLayoutActions, 0, 2)
        Me.tableLayoutMain.Controls.Add(Me.tableLayoutMenu, 0, 0)
        Me.tableLayoutMain.Controls.Add(Me.txtPatentInfo, 0, 10)
        Me.tableLayoutMain.Controls.Add(Me.tableLayoutFiledPub, 0, 4)
        Me.tableLayoutMain.Controls.Add(Me.tableLayoutOppIpc, 0, 6)
        Me.tableLayoutMain.Controls.Add(Me.tableLayoutAppInv, 0, 8)
        Me.tableLayoutMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutMain.Location = New System.Drawing.Point(0, 1)
        Me.tableLayoutMain.Margin = New System.Windows.Forms.Padding(0)
        Me.tableLayoutMain.Name = "tableLayoutMain"
        Me.tableLayoutMain.RowCount = 11
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 4.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 4.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 4.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableLayoutMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableLayoutMain.Size = New System.Drawing.Size(745, 598)
        Me.tableLayoutMain.TabIndex = 2
        '
        'tableLayoutActions
        '
        Me.tableLayoutActions.ColumnCount = 23
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 3.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 3.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 13.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 159.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 6.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 3.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 3.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 3.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 3.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 3.0!))
        Me.tableLayoutActions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tableLayoutActions.Controls.Add(Me.btnSendPerEMail, 21, 0)
        Me.tableLayoutActions.Controls.Add(Me.btnDocComment, 19, 0)
        Me.tableLayoutActions.Controls.Add(Me.HostLoadingCircle, 11, 0)
        Me.tableLayoutActions.Controls.Add(Me.btnHLMenu, 15, 0)
        Me.tableLayoutActions.Controls.Add(Me.btnFTLG, 13, 0)
        Me.tableLayoutActions.Controls.Add(Me.btnKeywordsMenu, 17, 0)
        Me.tableLayoutActions.Controls.Add(Me.picDocLink, 6, 0)
        Me.tableLayoutActions.Controls.Add(Me.picDownloadPdf, 4, 0)
        Me.tableLayoutActions.Controls.Add(Me.picLegStat, 2, 0)
        Me.tableLayoutActions.Controls.Add(Me.txtDocNo, 1, 0)
        Me.tableLayoutActions.Controls.Add(Me.pnlDocNoIco, 0, 0)
        Me.tableLayoutActions.Controls.Add(Me.btnTranslation, 9, 0)
        Me.tableLayoutActions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutActions.Location = New System.Drawing.Point(0, 27)
        Me.tableLayoutActions.Margin = New System.Windows.Forms.Padding(0)
        Me.tableLayoutActions.Name = "tableLayoutActions"
        Me.tableLayoutActions.RowCount = 1
        Me.tableLayoutActions.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutActions.Size = New System.Drawing.Size(745, 24)
        Me.tableLayoutActions.TabIndex = 3
        '
        'lblTranslateTo
        '
        Me.lblTranslateTo.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblTranslateTo.AutoSize = True
        Me.lblTranslateTo.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblTranslateTo.LngId = CType(0, Long)
        Me.lblTranslateTo.Location = New System.Drawing.Point(375, 5)
        Me.lblTranslateTo.Margin = New System.Windows.Forms.Padding(0)
        Me.lblTranslateTo.Name = "lblTranslateTo"
        Me.lblTranslateTo.Size = New System.Drawing.Size(88, 14)
        Me.lblTranslateTo.TabIndex = 46
        Me.lblTranslateTo.Text = "Translate to:"
        '
        'btnSendPerEMail
        '
        Me.btnSendPerEMail.AllowDrag = False
        Me.btnSendPerEMail.BackColor = System.Drawing.Color.White
        Me.btnSendPerEMail.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSendPerEMail.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.btnSendPerEMail.ButtonText = ""
        Me.btnSendPerEMail.Checked = False
        Me.btnSendPerEMail.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnSendPerEMail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSendPerEMail.DrawEdge = True
        Me.btnSendPerEMail.FixedBackColor = System.Drawing.Color.White
        Me.btnSendPerEMail.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnSendPerEMail.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnSendPerEMail.GlowEnabled = False
        Me.btnSendPerEMail.Image = My.Resources.Resources.E_Mail_16
        Me.btnSendPerEMail.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.btnSendPerEMail.LngId = CType(0, Long)
        Me.btnSendPerEMail.Location = New System.Drawing.Point(717, 0)
        Me.btnSendPerEMail.Margin = New System.Windows.Forms.Padding(0)
        Me.btnSendPerEMail.Name = "btnSendPerEMail"
        Me.btnSendPerEMail.PaintBorder = True
        Me.btnSendPerEMail.ShowFocus = True
        Me.btnSendPerEMail.Size = New System.Drawing.Size(25, 24)
        Me.btnSendPerEMail.TabIndex = 24
        Me.btnSendPerEMail.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnSendPerEMail.ToolTip = ""
        Me.btnSendPerEMail.UseFixedBackColor = False
        Me.btnSendPerEMail.Visible = False
        '
        'btnDocComment
        '
        Me.btnDocComment.AllowDrag = False
        Me.btnDocComment.BackColor = System.Drawing.Color.Transparent
        Me.btnDocComment.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnDocComment.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.btnDocComment.ButtonText = ""
        Me.btnDocComment.Checked = False
        Me.btnDocComment.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnDocComment.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnDocComment.DrawEdge = True
        Me.btnDocComment.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnDocComment.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnDocComment.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnDocComment.GlowEnabled = False
        Me.btnDocComment.Image = My.Resources.Resources.Edit_16
        Me.btnDocComment.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.btnDocComment.LngId = CType(0, Long)
        Me.btnDocComment.Location = New System.Drawing.Point(689, 0)
        Me.btnDocComment.Margin = New System.Windows.Forms.Padding(0)
        Me.btnDocComment.Name = "btnDocComment"
        Me.btnDocComment.PaintBorder = True
        Me.btnDocComment.ShowFocus = True
        Me.btnDocComment.Size = New System.Drawing.Size(25, 24)
        Me.btnDocComment.TabIndex = 3
        Me.btnDocComment.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnDocComment.ToolTip = ""
        Me.btnDocComment.UseFixedBackColor = False
        '
        'HostLoadingCircle
        '
        Me.HostLoadingCircle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HostLoadingCircle.Location = New System.Drawing.Point(540, 0)
        Me.HostLoadingCircle.Margin = New System.Windows.Forms.Padding(0)
        Me.HostLoadingCircle.Name = "HostLoadingCircle"
        Me.HostLoadingCircle.Size = New System.Drawing.Size(20, 24)
        Me.HostLoadingCircle.TabIndex = 47
        Me.HostLoadingCircle.Text = "ElementHost1"
        Me.HostLoadingCircle.Child = Me.LoadingCircleTrans
        '
        'btnHLMenu
        '
        Me.btnHLMenu.AllowDrag = False
        Me.btnHLMenu.BackColor = System.Drawing.Color.Transparent
        Me.btnHLMenu.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnHLMenu.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.btnHLMenu.ButtonText = ""
        Me.btnHLMenu.Checked = False
        Me.btnHLMenu.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnHLMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnHLMenu.DrawEdge = True
        Me.btnHLMenu.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnHLMenu.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnHLMenu.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnHLMenu.GlowEnabled = False
        Me.btnHLMenu.Image = My.Resources.Resources.HL
        Me.btnHLMenu.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.btnHLMenu.LngId = CType(0, Long)
        Me.btnHLMenu.Location = New System.Drawing.Point(633, 0)
        Me.btnHLMenu.Margin = New System.Windows.Forms.Padding(0)
        Me.btnHLMenu.Name = "btnHLMenu"
        Me.btnHLMenu.PaintBorder = True
        Me.btnHLMenu.ShowFocus = True
        Me.btnHLMenu.Size = New System.Drawing.Size(25, 24)
        Me.btnHLMenu.TabIndex = 33
        Me.btnHLMenu.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnHLMenu.ToolTip = ""
        Me.btnHLMenu.UseFixedBackColor = False
        '
        'btnFTLG
        '
        Me.btnFTLG.AllowDrag = False
        Me.btnFTLG.BackColor = System.Drawing.Color.Transparent
        Me.btnFTLG.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnFTLG.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.btnFTLG.ButtonText = "N/A"
        Me.btnFTLG.Checked = False
        Me.btnFTLG.CheckStyle = IxsaLix.Controls.SipContextMenu.CheckType.Image
        Me.btnFTLG.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnFTLG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnFTLG.DrawEdge = True
        Me.btnFTLG.DropDownStyle = IxsaLix.Controls.SipDropDownButton.SipDropDownButtonStyle.Rounded
        Me.btnFTLG.Enabled = False
        Me.btnFTLG.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnFTLG.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnFTLG.FixedText = False
        Me.btnFTLG.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFTLG.GlowEnabled = False
        Me.btnFTLG.Image = Nothing
        Me.btnFTLG.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.btnFTLG.ItemHeight = 20
        Me.btnFTLG.Location = New System.Drawing.Point(590, 0)
        Me.btnFTLG.Margin = New System.Windows.Forms.Padding(0)
        Me.btnFTLG.MinimumSize = New System.Drawing.Size(23, 20)
        Me.btnFTLG.Name = "btnFTLG"
        Me.btnFTLG.PaintBorder = True
        Me.btnFTLG.SelectedItem = "N/A"
        Me.btnFTLG.SelectedKey = ""
        Me.btnFTLG.ShowArrow = True
        Me.btnFTLG.ShowCheck = False
        Me.btnFTLG.ShowFocus = True
        Me.btnFTLG.ShowImage = False
        Me.btnFTLG.Size = New System.Drawing.Size(40, 24)
        Me.btnFTLG.TabIndex = 31
        Me.btnFTLG.Text = "N/A"
        Me.btnFTLG.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnFTLG.ToolTip = ""
        Me.btnFTLG.UseFixedBackColor = False
        '
        'btnKeywordsMenu
        '
        Me.btnKeywordsMenu.AllowDrag = False
        Me.btnKeywordsMenu.BackColor = System.Drawing.Color.Transparent
        Me.btnKeywordsMenu.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnKeywordsMenu.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.btnKeywordsMenu.ButtonText = ""
        Me.btnKeywordsMenu.Checked = False
        Me.btnKeywordsMenu.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnKeywordsMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnKeywordsMenu.DrawEdge = True
        Me.btnKeywordsMenu.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnKeywordsMenu.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnKeywordsMenu.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnKeywordsMenu.GlowEnabled = False
        Me.btnKeywordsMenu.Image = My.Resources.Resources.WordStat
        Me.btnKeywordsMenu.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.btnKeywordsMenu.LngId = CType(0, Long)
        Me.btnKeywordsMenu.Location = New System.Drawing.Point(661, 0)
        Me.btnKeywordsMenu.Margin = New System.Windows.Forms.Padding(0)
        Me.btnKeywordsMenu.Name = "btnKeywordsMenu"
        Me.btnKeywordsMenu.PaintBorder = True
        Me.btnKeywordsMenu.ShowFocus = True
        Me.btnKeywordsMenu.Size = New System.Drawing.Size(25, 24)
        Me.btnKeywordsMenu.TabIndex = 36
        Me.btnKeywordsMenu.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnKeywordsMenu.ToolTip = ""
        Me.btnKeywordsMenu.UseFixedBackColor = False
        '
        'picDocLink
        '
        Me.picDocLink.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picDocLink.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picDocLink.Image = My.Resources.Resources.File_Light_20
        Me.picDocLink.Location = New System.Drawing.Point(199, 0)
        Me.picDocLink.Margin = New System.Windows.Forms.Padding(0)
        Me.picDocLink.Name = "picDocLink"
        Me.picDocLink.Size = New System.Drawing.Size(26, 24)
        Me.picDocLink.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picDocLink.TabIndex = 44
        Me.picDocLink.TabStop = False
        '
        'picDownloadPdf
        '
        Me.picDownloadPdf.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picDownloadPdf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picDownloadPdf.Image = My.Resources.Resources.PDF_20
        Me.picDownloadPdf.Location = New System.Drawing.Point(170, 0)
        Me.picDownloadPdf.Margin = New System.Windows.Forms.Padding(0)
        Me.picDownloadPdf.Name = "picDownloadPdf"
        Me.picDownloadPdf.Size = New System.Drawing.Size(26, 24)
        Me.picDownloadPdf.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picDownloadPdf.TabIndex = 40
        Me.picDownloadPdf.TabStop = False
        '
        'picLegStat
        '
        Me.picLegStat.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picLegStat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picLegStat.Location = New System.Drawing.Point(141, 0)
        Me.picLegStat.Margin = New System.Windows.Forms.Padding(0)
        Me.picLegStat.Name = "picLegStat"
        Me.picLegStat.Size = New System.Drawing.Size(26, 24)
        Me.picLegStat.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picLegStat.TabIndex = 39
        Me.picLegStat.TabStop = False
        '
        'txtDocNo
        '
        Me.txtDocNo.BackColor = System.Drawing.Color.White
        Me.txtDocNo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.txtDocNo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDocNo.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.txtDocNo.ForeColor = System.Drawing.Color.Blue
        Me.txtDocNo.LngId = CType(0, Long)
        Me.txtDocNo.Location = New System.Drawing.Point(26, 0)
        Me.txtDocNo.Margin = New System.Windows.Forms.Padding(0)
        Me.txtDocNo.Name = "txtDocNo"
        Me.txtDocNo.Size = New System.Drawing.Size(115, 24)
        Me.txtDocNo.TabIndex = 27
        Me.txtDocNo.Text = "DE 0000000 A"
        Me.txtDocNo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlDocNoIco
        '
        Me.pnlDocNoIco.Location = New System.Drawing.Point(0, 0)
        Me.pnlDocNoIco.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlDocNoIco.Name = "pnlDocNoIco"
        Me.pnlDocNoIco.Size = New System.Drawing.Size(26, 24)
        Me.pnlDocNoIco.TabIndex = 45
        Me.pnlDocNoIco.TabStop = False
        '
        'tableLayoutMenu
        '
        Me.tableLayoutMenu.ColumnCount = 3
        Me.tableLayoutMenu.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 68.0!))
        Me.tableLayoutMenu.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 70.0!))
        Me.tableLayoutMenu.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutMenu.Controls.Add(Me.ToolsToolStripMenuItem, 1, 0)
        Me.tableLayoutMenu.Controls.Add(Me.ViewToolStripMenuItem, 0, 0)
        Me.tableLayoutMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutMenu.Location = New System.Drawing.Point(0, 0)
        Me.tableLayoutMenu.Margin = New System.Windows.Forms.Padding(0)
        Me.tableLayoutMenu.Name = "tableLayoutMenu"
        Me.tableLayoutMenu.RowCount = 1
        Me.tableLayoutMenu.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutMenu.Size = New System.Drawing.Size(745, 22)
        Me.tableLayoutMenu.TabIndex = 3
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.AllowDrag = False
        Me.ToolsToolStripMenuItem.BackColor = System.Drawing.Color.Transparent
        Me.ToolsToolStripMenuItem.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.ToolsToolStripMenuItem.BackGroundStyle = IxsaLix.Controls.ToolStripDropDownButtonControl.SipToolButtonBGStyle.TransparentOnMouseEnter
        Me.ToolsToolStripMenuItem.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.ToolsToolStripMenuItem.ButtonText = "1992"
        Me.ToolsToolStripMenuItem.Checked = False
        Me.ToolsToolStripMenuItem.CheckStyle = IxsaLix.Controls.SipContextMenu.CheckType.Image
        Me.ToolsToolStripMenuItem.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.ToolsToolStripMenuItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolsToolStripMenuItem.DrawEdge = True
        Me.ToolsToolStripMenuItem.DropDownStyle = IxsaLix.Controls.SipDropDownButton.SipDropDownButtonStyle.Rounded
        Me.ToolsToolStripMenuItem.FixedBackColor = System.Drawing.Color.Transparent
        Me.ToolsToolStripMenuItem.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.ToolsToolStripMenuItem.FixedText = True
        Me.ToolsToolStripMenuItem.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolsToolStripMenuItem.GlowEnabled = False
        Me.ToolsToolStripMenuItem.Image = Nothing
        Me.ToolsToolStripMenuItem.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.ToolsToolStripMenuItem.IsForToolStrip = True
        Me.ToolsToolStripMenuItem.ItemHeight = 20
        Me.ToolsToolStripMenuItem.LngId = CType(1992, Long)
        Me.ToolsToolStripMenuItem.Location = New System.Drawing.Point(68, 0)
        Me.ToolsToolStripMenuItem.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolsToolStripMenuItem.MinimumSize = New System.Drawing.Size(23, 20)
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.PaintBorder = True
        Me.ToolsToolStripMenuItem.SelectedItem = "Fenster"
        Me.ToolsToolStripMenuItem.SelectedKey = ""
        Me.ToolsToolStripMenuItem.ShowArrow = False
        Me.ToolsToolStripMenuItem.ShowCheck = False
        Me.ToolsToolStripMenuItem.ShowFocus = True
        Me.ToolsToolStripMenuItem.ShowImage = True
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(70, 22)
        Me.ToolsToolStripMenuItem.TabIndex = 9
        Me.ToolsToolStripMenuItem.Text = "Fenster"
        Me.ToolsToolStripMenuItem.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.ToolsToolStripMenuItem.ToolTip = ""
        Me.ToolsToolStripMenuItem.UseFixedBackColor = False
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.AllowDrag = False
        Me.ViewToolStripMenuItem.BackColor = System.Drawing.Color.Transparent
        Me.ViewToolStripMenuItem.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.ViewToolStripMenuItem.BackGroundStyle = IxsaLix.Controls.ToolStripDropDownButtonControl.SipToolButtonBGStyle.TransparentOnMouseEnter
        Me.ViewToolStripMenuItem.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.ViewToolStripMenuItem.ButtonText = "994"
        Me.ViewToolStripMenuItem.Checked = False
        Me.ViewToolStripMenuItem.CheckStyle = IxsaLix.Controls.SipContextMenu.CheckType.Image
        Me.ViewToolStripMenuItem.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.ViewToolStripMenuItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ViewToolStripMenuItem.DrawEdge = True
        Me.ViewToolStripMenuItem.DropDownStyle = IxsaLix.Controls.SipDropDownButton.SipDropDownButtonStyle.Rounded
        Me.ViewToolStripMenuItem.FixedBackColor = System.Drawing.Color.Transparent
        Me.ViewToolStripMenuItem.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.ViewToolStripMenuItem.FixedText = True
        Me.ViewToolStripMenuItem.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ViewToolStripMenuItem.GlowEnabled = False
        Me.ViewToolStripMenuItem.Image = Nothing
        Me.ViewToolStripMenuItem.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.ViewToolStripMenuItem.IsForToolStrip = True
        Me.ViewToolStripMenuItem.ItemHeight = 20
        Me.ViewToolStripMenuItem.LngId = CType(994, Long)
        Me.ViewToolStripMenuItem.Location = New System.Drawing.Point(0, 0)
        Me.ViewToolStripMenuItem.Margin = New System.Windows.Forms.Padding(0)
        Me.ViewToolStripMenuItem.MinimumSize = New System.Drawing.Size(23, 20)
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.PaintBorder = True
        Me.ViewToolStripMenuItem.SelectedItem = "Ansicht"
        Me.ViewToolStripMenuItem.SelectedKey = ""
        Me.ViewToolStripMenuItem.ShowArrow = False
        Me.ViewToolStripMenuItem.ShowCheck = True
        Me.ViewToolStripMenuItem.ShowFocus = True
        Me.ViewToolStripMenuItem.ShowImage = False
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(68, 22)
        Me.ViewToolStripMenuItem.TabIndex = 8
        Me.ViewToolStripMenuItem.Text = "Ansicht"
        Me.ViewToolStripMenuItem.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.ViewToolStripMenuItem.ToolTip = ""
        Me.ViewToolStripMenuItem.UseFixedBackColor = False
        '
        'txtPatentInfo
        '
        Me.txtPatentInfo.AutomatikScrollManagment = True
        Me.txtPatentInfo.AutoUpdateLinks = True
        Me.txtPatentInfo.BackColor = System.Drawing.SystemColors.Window
        Me.txtPatentInfo.BorderColor = System.Drawing.Color.Black
        Me.txtPatentInfo.DetectUrls = True
        Me.txtPatentInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPatentInfo.DrawBorder = False
        Me.txtPatentInfo.HideSelection = False
        Me.txtPatentInfo.Location = New System.Drawing.Point(0, 143)
        Me.txtPatentInfo.Margin = New System.Windows.Forms.Padding(0)
        Me.txtPatentInfo.Multiline = True
        Me.txtPatentInfo.Name = "txtPatentInfo"
        Me.txtPatentInfo.ReadOnly = False
        Me.txtPatentInfo.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs17\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtPatentInfo.ScrollBars = IxsaLix.Controls.SipFlatTextBox.SipScrollBars.Def
        Me.txtPatentInfo.ScrollPosition = 0
        Me.txtPatentInfo.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtPatentInfo.SelectedText = ""
        Me.txtPatentInfo.SelectionBackColor = System.Drawing.Color.White
        Me.txtPatentInfo.SelectionColor = System.Drawing.Color.Black
        Me.txtPatentInfo.SelectionFont = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPatentInfo.SelectionLength = 0
        Me.txtPatentInfo.SelectionStart = 0
        Me.txtPatentInfo.SimpleSearchEnabled = False
        Me.txtPatentInfo.Size = New System.Drawing.Size(745, 455)
        Me.txtPatentInfo.TabIndex = 23
        Me.txtPatentInfo.TextBoxWhiteBorder = CType(3, Long)
        '
        'tableLayoutFiledPub
        '
        Me.tableLayoutFiledPub.ColumnCount = 5
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 115.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 255.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 99.0!))
        Me.tableLayoutFiledPub.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 271.0!))
        Me.tableLayoutFiledPub.Controls.Add(Me.lblFiled, 0, 0)
        Me.tableLayoutFiledPub.Controls.Add(Me.txtPublished, 4, 0)
        Me.tableLayoutFiledPub.Controls.Add(Me.lblPub, 3, 0)
        Me.tableLayoutFiledPub.Controls.Add(Me.txtFiled, 1, 0)
        Me.tableLayoutFiledPub.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutFiledPub.Location = New System.Drawing.Point(0, 59)
        Me.tableLayoutFiledPub.Margin = New System.Windows.Forms.Padding(0)
        Me.tableLayoutFiledPub.Name = "tableLayoutFiledPub"
        Me.tableLayoutFiledPub.RowCount = 1
        Me.tableLayoutFiledPub.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutFiledPub.Size = New System.Drawing.Size(745, 24)
        Me.tableLayoutFiledPub.TabIndex = 4
        '
        'lblFiled
        '
        Me.lblFiled.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFiled.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblFiled.LngId = CType(1254, Long)
        Me.lblFiled.Location = New System.Drawing.Point(0, 4)
        Me.lblFiled.Margin = New System.Windows.Forms.Padding(0)
        Me.lblFiled.Name = "lblFiled"
        Me.lblFiled.Size = New System.Drawing.Size(115, 15)
        Me.lblFiled.TabIndex = 0
        Me.lblFiled.Text = "Filed:"
        '
        'txtPublished
        '
        Me.txtPublished.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtPublished.BackColor = System.Drawing.Color.White
        Me.txtPublished.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPublished.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.txtPublished.Location = New System.Drawing.Point(474, 4)
        Me.txtPublished.Margin = New System.Windows.Forms.Padding(0)
        Me.txtPublished.Multiline = False
        Me.txtPublished.Name = "txtPublished"
        Me.txtPublished.ReadOnly = True
        Me.txtPublished.Size = New System.Drawing.Size(255, 15)
        Me.txtPublished.TabIndex = 2
        Me.txtPublished.Text = ""
        '
        'lblPub
        '
        Me.lblPub.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblPub.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblPub.LngId = CType(0, Long)
        Me.lblPub.Location = New System.Drawing.Point(375, 4)
        Me.lblPub.Margin = New System.Windows.Forms.Padding(0)
        Me.lblPub.Name = "lblPub"
        Me.lblPub.Size = New System.Drawing.Size(99, 15)
        Me.lblPub.TabIndex = 1
        Me.lblPub.Text = "Publication Date:"
        '
        'txtFiled
        '
        Me.txtFiled.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtFiled.BackColor = System.Drawing.Color.White
        Me.txtFiled.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtFiled.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.txtFiled.Location = New System.Drawing.Point(115, 4)
        Me.txtFiled.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFiled.Multiline = False
        Me.txtFiled.Name = "txtFiled"
        Me.txtFiled.ReadOnly = True
        Me.txtFiled.Size = New System.Drawing.Size(255, 15)
        Me.txtFiled.TabIndex = 1
        Me.txtFiled.Text = ""
        '
        'tableLayoutOppIpc
        '
        Me.tableLayoutOppIpc.ColumnCount = 7
        Me.tableLayoutOppIpc.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 115.0!))
        Me.tableLayoutOppIpc.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 255.0!))
        Me.tableLayoutOppIpc.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutOppIpc.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 99.0!))
        Me.tableLayoutOppIpc.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 123.0!))
        Me.tableLayoutOppIpc.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 123.0!))
        Me.tableLayoutOppIpc.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tableLayoutOppIpc.Controls.Add(Me.lblIpc, 3, 0)
        Me.tableLayoutOppIpc.Controls.Add(Me.lstCpc, 5, 0)
        Me.tableLayoutOppIpc.Controls.Add(Me.txtOpposition, 1, 0)
        Me.tableLayoutOppIpc.Controls.Add(Me.btnIPCToSarch, 6, 0)
        Me.tableLayoutOppIpc.Controls.Add(Me.lstIpc, 4, 0)
        Me.tableLayoutOppIpc.Controls.Add(Me.lblOpposition, 0, 0)
        Me.tableLayoutOppIpc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutOppIpc.Location = New System.Drawing.Point(0, 87)
        Me.tableLayoutOppIpc.Margin = New System.Windows.Forms.Padding(0)
        Me.tableLayoutOppIpc.Name = "tableLayoutOppIpc"
        Me.tableLayoutOppIpc.RowCount = 1
        Me.tableLayoutOppIpc.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutOppIpc.Size = New System.Drawing.Size(745, 24)
        Me.tableLayoutOppIpc.TabIndex = 5
        '
        'lblIpc
        '
        Me.lblIpc.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblIpc.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblIpc.LngId = CType(0, Long)
        Me.lblIpc.Location = New System.Drawing.Point(375, 4)
        Me.lblIpc.Margin = New System.Windows.Forms.Padding(0)
        Me.lblIpc.Name = "lblIpc"
        Me.lblIpc.Size = New System.Drawing.Size(82, 15)
        Me.lblIpc.TabIndex = 1
        Me.lblIpc.Text = "IPC/CPC:"
        '
        'lstCpc
        '
        Me.lstCpc.AllowDrag = False
        Me.lstCpc.BackColor = System.Drawing.Color.White
        Me.lstCpc.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.lstCpc.BackGroundStyle = IxsaLix.Controls.ToolStripDropDownButtonControl.SipToolButtonBGStyle.WithoutBorder
        Me.lstCpc.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.lstCpc.ButtonText = ""
        Me.lstCpc.Checked = False
        Me.lstCpc.CheckStyle = IxsaLix.Controls.SipContextMenu.CheckType.Image
        Me.lstCpc.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.lstCpc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstCpc.DrawEdge = True
        Me.lstCpc.DropDownStyle = IxsaLix.Controls.SipDropDownButton.SipDropDownButtonStyle.Rounded
        Me.lstCpc.FixedBackColor = System.Drawing.Color.White
        Me.lstCpc.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.lstCpc.FixedText = False
        Me.lstCpc.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lstCpc.GlowEnabled = False
        Me.lstCpc.Image = Nothing
        Me.lstCpc.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.lstCpc.IsForToolStrip = True
        Me.lstCpc.ItemHeight = 20
        Me.lstCpc.LngId = CType(0, Long)
        Me.lstCpc.Location = New System.Drawing.Point(597, 0)
        Me.lstCpc.Margin = New System.Windows.Forms.Padding(0)
        Me.lstCpc.MinimumSize = New System.Drawing.Size(23, 19)
        Me.lstCpc.Name = "lstCpc"
        Me.lstCpc.PaintBorder = True
        Me.lstCpc.SelectedItem = ""
        Me.lstCpc.SelectedKey = ""
        Me.lstCpc.ShowArrow = True
        Me.lstCpc.ShowCheck = False
        Me.lstCpc.ShowFocus = True
        Me.lstCpc.ShowImage = False
        Me.lstCpc.Size = New System.Drawing.Size(123, 24)
        Me.lstCpc.TabIndex = 3
        Me.lstCpc.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.lstCpc.ToolTip = ""
        Me.lstCpc.UseFixedBackColor = True
        '
        'txtOpposition
        '
        Me.txtOpposition.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtOpposition.BackColor = System.Drawing.Color.White
        Me.txtOpposition.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtOpposition.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.txtOpposition.Location = New System.Drawing.Point(115, 4)
        Me.txtOpposition.Margin = New System.Windows.Forms.Padding(0)
        Me.txtOpposition.Multiline = False
        Me.txtOpposition.Name = "txtOpposition"
        Me.txtOpposition.ReadOnly = True
        Me.txtOpposition.Size = New System.Drawing.Size(255, 15)
        Me.txtOpposition.TabIndex = 3
        Me.txtOpposition.Text = ""
        '
        'btnIPCToSarch
        '
        Me.btnIPCToSarch.AllowDrag = False
        Me.btnIPCToSarch.BackColor = System.Drawing.Color.White
        Me.btnIPCToSarch.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnIPCToSarch.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.btnIPCToSarch.ButtonText = ""
        Me.btnIPCToSarch.Checked = False
        Me.btnIPCToSarch.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnIPCToSarch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnIPCToSarch.DrawEdge = True
        Me.btnIPCToSarch.FixedBackColor = System.Drawing.Color.White
        Me.btnIPCToSarch.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnIPCToSarch.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnIPCToSarch.GlowEnabled = False
        Me.btnIPCToSarch.Image = My.Resources.Resources.Plus_Loupe
        Me.btnIPCToSarch.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.btnIPCToSarch.IsForToolStrip = True
        Me.btnIPCToSarch.LngId = CType(0, Long)
        Me.btnIPCToSarch.Location = New System.Drawing.Point(720, 0)
        Me.btnIPCToSarch.Margin = New System.Windows.Forms.Padding(0)
        Me.btnIPCToSarch.MinimumSize = New System.Drawing.Size(23, 19)
        Me.btnIPCToSarch.Name = "btnIPCToSarch"
        Me.btnIPCToSarch.PaintBorder = True
        Me.btnIPCToSarch.ShowFocus = True
        Me.btnIPCToSarch.Size = New System.Drawing.Size(25, 24)
        Me.btnIPCToSarch.TabIndex = 3
        Me.btnIPCToSarch.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnIPCToSarch.ToolTip = ""
        Me.btnIPCToSarch.UseFixedBackColor = True
        '
        'lstIpc
        '
        Me.lstIpc.AllowDrag = False
        Me.lstIpc.BackColor = System.Drawing.Color.White
        Me.lstIpc.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.lstIpc.BackGroundStyle = IxsaLix.Controls.ToolStripDropDownButtonControl.SipToolButtonBGStyle.WithoutBorder
        Me.lstIpc.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.lstIpc.ButtonText = ""
        Me.lstIpc.Checked = False
        Me.lstIpc.CheckStyle = IxsaLix.Controls.SipContextMenu.CheckType.Image
        Me.lstIpc.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.lstIpc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstIpc.DrawEdge = True
        Me.lstIpc.DropDownStyle = IxsaLix.Controls.SipDropDownButton.SipDropDownButtonStyle.Rounded
        Me.lstIpc.FixedBackColor = System.Drawing.Color.White
        Me.lstIpc.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.lstIpc.FixedText = False
        Me.lstIpc.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lstIpc.GlowEnabled = False
        Me.lstIpc.Image = Nothing
        Me.lstIpc.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.lstIpc.IsForToolStrip = True
        Me.lstIpc.ItemHeight = 20
        Me.lstIpc.LngId = CType(0, Long)
        Me.lstIpc.Location = New System.Drawing.Point(474, 0)
        Me.lstIpc.Margin = New System.Windows.Forms.Padding(0)
        Me.lstIpc.MinimumSize = New System.Drawing.Size(23, 19)
        Me.lstIpc.Name = "lstIpc"
        Me.lstIpc.PaintBorder = True
        Me.lstIpc.SelectedItem = ""
        Me.lstIpc.SelectedKey = ""
        Me.lstIpc.ShowArrow = True
        Me.lstIpc.ShowCheck = False
        Me.lstIpc.ShowFocus = True
        Me.lstIpc.ShowImage = False
        Me.lstIpc.Size = New System.Drawing.Size(123, 24)
        Me.lstIpc.TabIndex = 2
        Me.lstIpc.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.lstIpc.ToolTip = ""
        Me.lstIpc.UseFixedBackColor = True
        '
        'lblOpposition
        '
        Me.lblOpposition.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblOpposition.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblOpposition.LngId = CType(0, Long)
        Me.lblOpposition.Location = New System.Drawing.Point(0, 4)
        Me.lblOpposition.Margin = New System.Windows.Forms.Padding(0)
        Me.lblOpposition.Name = "lblOpposition"
        Me.lblOpposition.Size = New System.Drawing.Size(114, 15)
        Me.lblOpposition.TabIndex = 0
        Me.lblOpposition.Text = "Opposition:"
        '
        'tableLayoutAppInv
        '
        Me.tableLayoutAppInv.ColumnCount = 7
        Me.tableLayoutAppInv.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 115.0!))
        Me.tableLayoutAppInv.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 230.0!))
        Me.tableLayoutAppInv.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tableLayoutAppInv.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutAppInv.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 99.0!))
        Me.tableLayoutAppInv.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 246.0!))
        Me.tableLayoutAppInv.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tableLayoutAppInv.Controls.Add(Me.btnInvToSarch, 6, 0)
        Me.tableLayoutAppInv.Controls.Add(Me.lstInventor, 5, 0)
        Me.tableLayoutAppInv.Controls.Add(Me.btnAppToSarch, 2, 0)
        Me.tableLayoutAppInv.Controls.Add(Me.lstApplicant, 1, 0)
        Me.tableLayoutAppInv.Controls.Add(Me.lblApplicant, 0, 0)
        Me.tableLayoutAppInv.Controls.Add(Me.lblInventor, 4, 0)
        Me.tableLayoutAppInv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayoutAppInv.Location = New System.Drawing.Point(0, 115)
        Me.tableLayoutAppInv.Margin = New System.Windows.Forms.Padding(0)
        Me.tableLayoutAppInv.Name = "tableLayoutAppInv"
        Me.tableLayoutAppInv.RowCount = 1
        Me.tableLayoutAppInv.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayoutAppInv.Size = New System.Drawing.Size(745, 24)
        Me.tableLayoutAppInv.TabIndex = 6
        '
        'btnInvToSarch
        '
        Me.btnInvToSarch.AllowDrag = False
        Me.btnInvToSarch.BackColor = System.Drawing.Color.White
        Me.btnInvToSarch.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnInvToSarch.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.btnInvToSarch.ButtonText = ""
        Me.btnInvToSarch.Checked = False
        Me.btnInvToSarch.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnInvToSarch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnInvToSarch.DrawEdge = True
        Me.btnInvToSarch.FixedBackColor = System.Drawing.Color.White
        Me.btnInvToSarch.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnInvToSarch.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnInvToSarch.GlowEnabled = False
        Me.btnInvToSarch.Image = My.Resources.Resources.Plus_Loupe
        Me.btnInvToSarch.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.btnInvToSarch.IsForToolStrip = True
        Me.btnInvToSarch.LngId = CType(0, Long)
        Me.btnInvToSarch.Location = New System.Drawing.Point(720, 0)
        Me.btnInvToSarch.Margin = New System.Windows.Forms.Padding(0)
        Me.btnInvToSarch.MinimumSize = New System.Drawing.Size(23, 19)
        Me.btnInvToSarch.Name = "btnInvToSarch"
        Me.btnInvToSarch.PaintBorder = True
        Me.btnInvToSarch.ShowFocus = True
        Me.btnInvToSarch.Size = New System.Drawing.Size(25, 24)
        Me.btnInvToSarch.TabIndex = 4
        Me.btnInvToSarch.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnInvToSarch.ToolTip = ""
        Me.btnInvToSarch.UseFixedBackColor = True
        '
        'lstInventor
        '
        Me.lstInventor.AllowDrag = False
        Me.lstInventor.BackColor = System.Drawing.Color.White
        Me.lstInventor.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.lstInventor.BackGroundStyle = IxsaLix.Controls.ToolStripDropDownButtonControl.SipToolButtonBGStyle.WithoutBorder
        Me.lstInventor.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.lstInventor.ButtonText = ""
        Me.lstInventor.Checked = False
        Me.lstInventor.CheckStyle = IxsaLix.Controls.SipContextMenu.CheckType.Image
        Me.lstInventor.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.lstInventor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstInventor.DrawEdge = True
        Me.lstInventor.DropDownStyle = IxsaLix.Controls.SipDropDownButton.SipDropDownButtonStyle.Rounded
        Me.lstInventor.FixedBackColor = System.Drawing.Color.White
        Me.lstInventor.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.lstInventor.FixedText = False
        Me.lstInventor.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lstInventor.GlowEnabled = False
        Me.lstInventor.Image = Nothing
        Me.lstInventor.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.lstInventor.IsForToolStrip = True
        Me.lstInventor.ItemHeight = 20
        Me.lstInventor.LngId = CType(0, Long)
        Me.lstInventor.Location = New System.Drawing.Point(474, 0)
        Me.lstInventor.Margin = New System.Windows.Forms.Padding(0)
        Me.lstInventor.MinimumSize = New System.Drawing.Size(23, 20)
        Me.lstInventor.Name = "lstInventor"
        Me.lstInventor.PaintBorder = True
        Me.lstInventor.SelectedItem = ""
        Me.lstInventor.SelectedKey = ""
        Me.lstInventor.ShowArrow = True
        Me.lstInventor.ShowCheck = False
        Me.lstInventor.ShowFocus = True
        Me.lstInventor.ShowImage = False
        Me.lstInventor.Size = New System.Drawing.Size(246, 24)
        Me.lstInventor.TabIndex = 2
        Me.lstInventor.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.lstInventor.ToolTip = ""
        Me.lstInventor.UseFixedBackColor = True
        '
        'btnAppToSarch
        '
        Me.btnAppToSarch.AllowDrag = False
        Me.btnAppToSarch.BackColor = System.Drawing.Color.White
        Me.btnAppToSarch.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnAppToSarch.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.btnAppToSarch.ButtonText = ""
        Me.btnAppToSarch.Checked = False
        Me.btnAppToSarch.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnAppToSarch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnAppToSarch.DrawEdge = True
        Me.btnAppToSarch.FixedBackColor = System.Drawing.Color.White
        Me.btnAppToSarch.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnAppToSarch.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnAppToSarch.GlowEnabled = False
        Me.btnAppToSarch.Image = My.Resources.Resources.Plus_Loupe
        Me.btnAppToSarch.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.btnAppToSarch.IsForToolStrip = True
        Me.btnAppToSarch.LngId = CType(0, Long)
        Me.btnAppToSarch.Location = New System.Drawing.Point(345, 0)
        Me.btnAppToSarch.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAppToSarch.MinimumSize = New System.Drawing.Size(23, 19)
        Me.btnAppToSarch.Name = "btnAppToSarch"
        Me.btnAppToSarch.PaintBorder = True
        Me.btnAppToSarch.ShowFocus = True
        Me.btnAppToSarch.Size = New System.Drawing.Size(25, 24)
        Me.btnAppToSarch.TabIndex = 5
        Me.btnAppToSarch.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnAppToSarch.ToolTip = ""
        Me.btnAppToSarch.UseFixedBackColor = True
        '
        'lstApplicant
        '
        Me.lstApplicant.AllowDrag = False
        Me.lstApplicant.BackColor = System.Drawing.Color.White
        Me.lstApplicant.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.lstApplicant.BackGroundStyle = IxsaLix.Controls.ToolStripDropDownButtonControl.SipToolButtonBGStyle.WithoutBorder
        Me.lstApplicant.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.lstApplicant.ButtonText = ""
        Me.lstApplicant.Checked = False
        Me.lstApplicant.CheckStyle = IxsaLix.Controls.SipContextMenu.CheckType.Image
        Me.lstApplicant.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.lstApplicant.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstApplicant.DrawEdge = True
        Me.lstApplicant.DropDownStyle = IxsaLix.Controls.SipDropDownButton.SipDropDownButtonStyle.Rounded
        Me.lstApplicant.FixedBackColor = System.Drawing.Color.White
        Me.lstApplicant.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.lstApplicant.FixedText = False
        Me.lstApplicant.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lstApplicant.GlowEnabled = False
        Me.lstApplicant.Image = Nothing
        Me.lstApplicant.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.lstApplicant.IsForToolStrip = True
        Me.lstApplicant.ItemHeight = 20
        Me.lstApplicant.LngId = CType(0, Long)
        Me.lstApplicant.Location = New System.Drawing.Point(115, 0)
        Me.lstApplicant.Margin = New System.Windows.Forms.Padding(0)
        Me.lstApplicant.MinimumSize = New System.Drawing.Size(23, 20)
        Me.lstApplicant.Name = "lstApplicant"
        Me.lstApplicant.PaintBorder = True
        Me.lstApplicant.SelectedItem = ""
        Me.lstApplicant.SelectedKey = ""
        Me.lstApplicant.ShowArrow = True
        Me.lstApplicant.ShowCheck = False
        Me.lstApplicant.ShowFocus = True
        Me.lstApplicant.ShowImage = False
        Me.lstApplicant.Size = New System.Drawing.Size(230, 24)
        Me.lstApplicant.TabIndex = 1
        Me.lstApplicant.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.lstApplicant.ToolTip = ""
        Me.lstApplicant.UseFixedBackColor = True
        '
        'lblApplicant
        '
        Me.lblApplicant.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblApplicant.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblApplicant.LngId = CType(1259, Long)
        Me.lblApplicant.Location = New System.Drawing.Point(0, 4)
        Me.lblApplicant.Margin = New System.Windows.Forms.Padding(0)
        Me.lblApplicant.Name = "lblApplicant"
        Me.lblApplicant.Size = New System.Drawing.Size(107, 15)
        Me.lblApplicant.TabIndex = 0
        Me.lblApplicant.Text = "Applicant:"
        '
        'lblInventor
        '
        Me.lblInventor.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblInventor.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblInventor.LngId = CType(0, Long)
        Me.lblInventor.Location = New System.Drawing.Point(375, 4)
        Me.lblInventor.Margin = New System.Windows.Forms.Padding(0)
        Me.lblInventor.Name = "lblInventor"
        Me.lblInventor.Size = New System.Drawing.Size(99, 15)
        Me.lblInventor.TabIndex = 3
        Me.lblInventor.Text = "Inventor:"
        '
        'splitDocCmt
        '
        Me.splitDocCmt.BackColor = System.Drawing.Color.Gray
        Me.splitDocCmt.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.splitDocCmt.Location = New System.Drawing.Point(0, 599)
        Me.splitDocCmt.Name = "splitDocCmt"
        Me.splitDocCmt.Size = New System.Drawing.Size(745, 2)
        Me.splitDocCmt.TabIndex = 26
        Me.splitDocCmt.TabStop = False
        Me.splitDocCmt.Visible = False
        '
        'pnlDocCmt
        '
        Me.pnlDocCmt.BackColor = System.Drawing.Color.Transparent
        Me.pnlDocCmt.Controls.Add(Me.pnlDocCmtTxtBtn)
        Me.pnlDocCmt.Controls.Add(Me.Panel17)
        Me.pnlDocCmt.Controls.Add(Me.lblDocCmt)
        Me.pnlDocCmt.Controls.Add(Me.tabAddFld)
        Me.pnlDocCmt.Controls.Add(Me.lblAddFldTab)
        Me.pnlDocCmt.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlDocCmt.Location = New System.Drawing.Point(0, 601)
        Me.pnlDocCmt.Name = "pnlDocCmt"
        Me.pnlDocCmt.Size = New System.Drawing.Size(745, 150)
        Me.pnlDocCmt.TabIndex = 25
        Me.pnlDocCmt.Visible = False
        '
        'pnlDocCmtTxtBtn
        '
        Me.pnlDocCmtTxtBtn.BackColor = System.Drawing.Color.Transparent
        Me.pnlDocCmtTxtBtn.Controls.Add(Me.txtDocCmt)
        Me.pnlDocCmtTxtBtn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDocCmtTxtBtn.Location = New System.Drawing.Point(0, 76)
        Me.pnlDocCmtTxtBtn.Name = "pnlDocCmtTxtBtn"
        Me.pnlDocCmtTxtBtn.Size = New System.Drawing.Size(745, 52)
        Me.pnlDocCmtTxtBtn.TabIndex = 26
        '
        'txtDocCmt
        '
        Me.txtDocCmt.AutomatikScrollManagment = True
        Me.txtDocCmt.AutoUpdateLinks = True
        Me.txtDocCmt.BackColor = System.Drawing.SystemColors.Window
        Me.txtDocCmt.BorderColor = System.Drawing.Color.Gray
        Me.txtDocCmt.DetectUrls = True
        Me.txtDocCmt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDocCmt.DrawBorder = True
        Me.txtDocCmt.HideSelection = False
        Me.txtDocCmt.Location = New System.Drawing.Point(0, 0)
        Me.txtDocCmt.Multiline = True
        Me.txtDocCmt.Name = "txtDocCmt"
        Me.txtDocCmt.ReadOnly = False
        Me.txtDocCmt.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs17\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtDocCmt.ScrollBars = IxsaLix.Controls.SipFlatTextBox.SipScrollBars.Def
        Me.txtDocCmt.ScrollPosition = 0
        Me.txtDocCmt.SelectedRtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1031\uc1 }" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.txtDocCmt.SelectedText = ""
        Me.txtDocCmt.SelectionBackColor = System.Drawing.Color.White
        Me.txtDocCmt.SelectionColor = System.Drawing.Color.Black
        Me.txtDocCmt.SelectionFont = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDocCmt.SelectionLength = 0
        Me.txtDocCmt.SelectionStart = 0
        Me.txtDocCmt.SimpleSearchEnabled = False
        Me.txtDocCmt.Size = New System.Drawing.Size(745, 52)
        Me.txtDocCmt.TabIndex = 0
        Me.txtDocCmt.TextBoxWhiteBorder = CType(3, Long)
        '
        'Panel17
        '
        Me.Panel17.BackColor = System.Drawing.Color.Transparent
        Me.Panel17.Controls.Add(Me.pnlDocCmtButtons)
        Me.Panel17.Controls.Add(Me.btnCnclDocCmt)
        Me.Panel17.Controls.Add(Me.btnSaveDocCmt)
        Me.Panel17.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel17.Location = New System.Drawing.Point(0, 128)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(745, 22)
        Me.Panel17.TabIndex = 27
        '
        'pnlDocCmtButtons
        '
        Me.pnlDocCmtButtons.BackColor = System.Drawing.Color.Transparent
        Me.pnlDocCmtButtons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDocCmtButtons.Location = New System.Drawing.Point(0, 0)
        Me.pnlDocCmtButtons.Name = "pnlDocCmtButtons"
        Me.pnlDocCmtButtons.Size = New System.Drawing.Size(652, 22)
        Me.pnlDocCmtButtons.TabIndex = 1
        '
        'btnCnclDocCmt
        '
        Me.btnCnclDocCmt.AllowDrag = False
        Me.btnCnclDocCmt.BackColor = System.Drawing.Color.White
        Me.btnCnclDocCmt.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnCnclDocCmt.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.btnCnclDocCmt.ButtonText = "Cancel"
        Me.btnCnclDocCmt.Checked = False
        Me.btnCnclDocCmt.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnCnclDocCmt.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCnclDocCmt.DrawEdge = True
        Me.btnCnclDocCmt.Enabled = False
        Me.btnCnclDocCmt.FixedBackColor = System.Drawing.Color.White
        Me.btnCnclDocCmt.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnCnclDocCmt.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCnclDocCmt.GlowEnabled = False
        Me.btnCnclDocCmt.Image = Nothing
        Me.btnCnclDocCmt.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.btnCnclDocCmt.IsForToolStrip = True
        Me.btnCnclDocCmt.LngId = CType(24, Long)
        Me.btnCnclDocCmt.Location = New System.Drawing.Point(652, 0)
        Me.btnCnclDocCmt.Name = "btnCnclDocCmt"
        Me.btnCnclDocCmt.PaintBorder = True
        Me.btnCnclDocCmt.ShowFocus = True
        Me.btnCnclDocCmt.Size = New System.Drawing.Size(49, 22)
        Me.btnCnclDocCmt.TabIndex = 83
        Me.btnCnclDocCmt.Text = "Cancel"
        Me.btnCnclDocCmt.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnCnclDocCmt.ToolTip = ""
        Me.btnCnclDocCmt.UseFixedBackColor = True
        '
        'btnSaveDocCmt
        '
        Me.btnSaveDocCmt.AllowDrag = False
        Me.btnSaveDocCmt.BackColor = System.Drawing.Color.White
        Me.btnSaveDocCmt.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSaveDocCmt.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.btnSaveDocCmt.ButtonText = "Save"
        Me.btnSaveDocCmt.Checked = False
        Me.btnSaveDocCmt.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnSaveDocCmt.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSaveDocCmt.DrawEdge = True
        Me.btnSaveDocCmt.Enabled = False
        Me.btnSaveDocCmt.FixedBackColor = System.Drawing.Color.White
        Me.btnSaveDocCmt.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnSaveDocCmt.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSaveDocCmt.GlowEnabled = False
        Me.btnSaveDocCmt.Image = Nothing
        Me.btnSaveDocCmt.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.btnSaveDocCmt.IsForToolStrip = True
        Me.btnSaveDocCmt.LngId = CType(211, Long)
        Me.btnSaveDocCmt.Location = New System.Drawing.Point(701, 0)
        Me.btnSaveDocCmt.Name = "btnSaveDocCmt"
        Me.btnSaveDocCmt.PaintBorder = True
        Me.btnSaveDocCmt.ShowFocus = True
        Me.btnSaveDocCmt.Size = New System.Drawing.Size(44, 22)
        Me.btnSaveDocCmt.TabIndex = 82
        Me.btnSaveDocCmt.Text = "Save"
        Me.btnSaveDocCmt.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnSaveDocCmt.ToolTip = ""
        Me.btnSaveDocCmt.UseFixedBackColor = True
        '
        'lblDocCmt
        '
        Me.lblDocCmt.BackColor = System.Drawing.Color.Transparent
        Me.lblDocCmt.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDocCmt.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDocCmt.LngId = CType(147, Long)
        Me.lblDocCmt.Location = New System.Drawing.Point(0, 60)
        Me.lblDocCmt.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.lblDocCmt.Name = "lblDocCmt"
        Me.lblDocCmt.Size = New System.Drawing.Size(745, 16)
        Me.lblDocCmt.TabIndex = 2
        Me.lblDocCmt.Text = "Bewertungskommentar"
        '
        'tabAddFld
        '
        Me.tabAddFld.Dock = System.Windows.Forms.DockStyle.Top
        Me.tabAddFld.Location = New System.Drawing.Point(0, 16)
        Me.tabAddFld.MakeHeaderFlat = False
        Me.tabAddFld.Name = "tabAddFld"
        Me.tabAddFld.Size = New System.Drawing.Size(745, 44)
        Me.tabAddFld.TabIndex = 28
        '
        'lblAddFldTab
        '
        Me.lblAddFldTab.BackColor = System.Drawing.Color.Transparent
        Me.lblAddFldTab.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblAddFldTab.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAddFldTab.LngId = CType(1582, Long)
        Me.lblAddFldTab.Location = New System.Drawing.Point(0, 0)
        Me.lblAddFldTab.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.lblAddFldTab.Name = "lblAddFldTab"
        Me.lblAddFldTab.Size = New System.Drawing.Size(745, 16)
        Me.lblAddFldTab.TabIndex = 2
        Me.lblAddFldTab.Text = "Zusätzliche Felder"
        '
        'mnuLine
        '
        Me.mnuLine.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.mnuLine.Dock = System.Windows.Forms.DockStyle.Top
        Me.mnuLine.Location = New System.Drawing.Point(0, 0)
        Me.mnuLine.Name = "mnuLine"
        Me.mnuLine.Size = New System.Drawing.Size(745, 1)
        Me.mnuLine.TabIndex = 21
        '
        'pnlTopRight
        '
        Me.pnlTopRight.BackColor = System.Drawing.Color.White
        Me.pnlTopRight.Controls.Add(Me.splitRight)
        Me.pnlTopRight.Controls.Add(Me.Panel3)
        Me.pnlTopRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTopRight.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopRight.Name = "pnlTopRight"
        Me.pnlTopRight.Size = New System.Drawing.Size(367, 751)
        Me.pnlTopRight.TabIndex = 1
        '
        'splitRight
        '
        Me.splitRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitRight.Location = New System.Drawing.Point(0, 1)
        Me.splitRight.Name = "splitRight"
        Me.splitRight.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitRight.Panel1
        '
        Me.splitRight.Panel1.Controls.Add(Me.picImage)
        Me.splitRight.Panel1.Controls.Add(Me.prgImg)
        '
        'splitRight.Panel2
        '
        Me.splitRight.Panel2.Controls.Add(Me.picMosaic)
        Me.splitRight.Size = New System.Drawing.Size(367, 750)
        Me.splitRight.SplitterDistance = 451
        Me.splitRight.TabIndex = 3
        '
        'picImage
        '
        Me.picImage.ActImagePosition = -1
        Me.picImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picImage.Location = New System.Drawing.Point(0, 0)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(367, 435)
        Me.picImage.TabIndex = 5
        '
        'prgImg
        '
        Me.prgImg.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.prgImg.GrayPercent = 0
        Me.prgImg.GreenPercent = 0
        Me.prgImg.Location = New System.Drawing.Point(0, 435)
        Me.prgImg.Name = "prgImg"
        Me.prgImg.OneStepTimeMS = 0
        Me.prgImg.RedPercent = 0
        Me.prgImg.Size = New System.Drawing.Size(367, 16)
        Me.prgImg.TabIndex = 4
        '
        'picMosaic
        '
        Me.picMosaic.BackColor = System.Drawing.Color.White
        Me.picMosaic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picMosaic.Location = New System.Drawing.Point(0, 0)
        Me.picMosaic.Name = "picMosaic"
        Me.picMosaic.Size = New System.Drawing.Size(367, 295)
        Me.picMosaic.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(367, 1)
        Me.Panel3.TabIndex = 0
        '
        'Panel13
        '
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel13.Location = New System.Drawing.Point(428, 0)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(5, 22)
        Me.Panel13.TabIndex = 34
        '
        'pnlBottomBar
        '
        Me.pnlBottomBar.Controls.Add(Me.btnShowDocCmt)
        Me.pnlBottomBar.Controls.Add(Me.btnCheck)
        Me.pnlBottomBar.Controls.Add(Me.btnUp)
        Me.pnlBottomBar.Controls.Add(Me.btnDown)
        Me.pnlBottomBar.Controls.Add(Me.btnSep1)
        Me.pnlBottomBar.Controls.Add(Me.btnNotRel)
        Me.pnlBottomBar.Controls.Add(Me.btnRead)
        Me.pnlBottomBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottomBar.Location = New System.Drawing.Point(0, 751)
        Me.pnlBottomBar.Name = "pnlBottomBar"
        Me.pnlBottomBar.Size = New System.Drawing.Size(1123, 20)
        Me.pnlBottomBar.TabIndex = 22
        '
        'btnShowDocCmt
        '
        Me.btnShowDocCmt.AllowDrag = False
        Me.btnShowDocCmt.BackColor = System.Drawing.Color.Transparent
        Me.btnShowDocCmt.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnShowDocCmt.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.LeftRoundedTransparent
        Me.btnShowDocCmt.ButtonText = "Document Comment"
        Me.btnShowDocCmt.Checked = False
        Me.btnShowDocCmt.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnShowDocCmt.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnShowDocCmt.DrawEdge = True
        Me.btnShowDocCmt.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnShowDocCmt.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnShowDocCmt.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShowDocCmt.GlowEnabled = False
        Me.btnShowDocCmt.Image = My.Resources.Resources.ArrowUp
        Me.btnShowDocCmt.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Image_Right
        Me.btnShowDocCmt.IsForToolStrip = True
        Me.btnShowDocCmt.LngId = CType(2428, Long)
        Me.btnShowDocCmt.Location = New System.Drawing.Point(114, 0)
        Me.btnShowDocCmt.Name = "btnShowDocCmt"
        Me.btnShowDocCmt.PaintBorder = True
        Me.btnShowDocCmt.ShowFocus = True
        Me.btnShowDocCmt.Size = New System.Drawing.Size(156, 20)
        Me.btnShowDocCmt.TabIndex = 81
        Me.btnShowDocCmt.Text = "Document comment"
        Me.btnShowDocCmt.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnShowDocCmt.ToolTip = ""
        Me.btnShowDocCmt.UseFixedBackColor = False
        '
        'btnCheck
        '
        Me.btnCheck.AllowDrag = False
        Me.btnCheck.BackColor = System.Drawing.Color.Transparent
        Me.btnCheck.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnCheck.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.LeftRoundedTransparentFix
        Me.btnCheck.ButtonText = "Check"
        Me.btnCheck.Checked = False
        Me.btnCheck.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnCheck.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnCheck.DrawEdge = True
        Me.btnCheck.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnCheck.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnCheck.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCheck.GlowEnabled = False
        Me.btnCheck.Image = Nothing
        Me.btnCheck.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.btnCheck.IsForToolStrip = True
        Me.btnCheck.LngId = CType(328, Long)
        Me.btnCheck.Location = New System.Drawing.Point(0, 0)
        Me.btnCheck.Name = "btnCheck"
        Me.btnCheck.PaintBorder = True
        Me.btnCheck.ShowFocus = True
        Me.btnCheck.Size = New System.Drawing.Size(114, 20)
        Me.btnCheck.TabIndex = 12
        Me.btnCheck.Text = "Check"
        Me.btnCheck.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnCheck.ToolTip = ""
        Me.btnCheck.UseFixedBackColor = False
        Me.btnCheck.Visible = False
        '
        'btnUp
        '
        Me.btnUp.AllowDrag = False
        Me.btnUp.BackColor = System.Drawing.Color.Transparent
        Me.btnUp.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnUp.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.btnUp.ButtonText = "Previous"
        Me.btnUp.Checked = False
        Me.btnUp.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnUp.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnUp.DrawEdge = True
        Me.btnUp.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnUp.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnUp.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUp.GlowEnabled = False
        Me.btnUp.Image = My.Resources.Resources.back
        Me.btnUp.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.btnUp.IsForToolStrip = True
        Me.btnUp.LngId = CType(148, Long)
        Me.btnUp.Location = New System.Drawing.Point(659, 0)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.PaintBorder = True
        Me.btnUp.ShowFocus = True
        Me.btnUp.Size = New System.Drawing.Size(105, 20)
        Me.btnUp.TabIndex = 11
        Me.btnUp.Text = "Previous"
        Me.btnUp.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnUp.ToolTip = ""
        Me.btnUp.UseFixedBackColor = False
        '
        'btnDown
        '
        Me.btnDown.AllowDrag = False
        Me.btnDown.BackColor = System.Drawing.Color.Transparent
        Me.btnDown.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnDown.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.btnDown.ButtonText = "Next"
        Me.btnDown.Checked = False
        Me.btnDown.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnDown.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnDown.DrawEdge = True
        Me.btnDown.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnDown.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnDown.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDown.GlowEnabled = False
        Me.btnDown.Image = My.Resources.Resources.forward
        Me.btnDown.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Image_Right
        Me.btnDown.IsForToolStrip = True
        Me.btnDown.LngId = CType(149, Long)
        Me.btnDown.Location = New System.Drawing.Point(764, 0)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.PaintBorder = True
        Me.btnDown.ShowFocus = True
        Me.btnDown.Size = New System.Drawing.Size(105, 20)
        Me.btnDown.TabIndex = 10
        Me.btnDown.Text = "Next"
        Me.btnDown.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnDown.ToolTip = ""
        Me.btnDown.UseFixedBackColor = False
        '
        'btnSep1
        '
        Me.btnSep1.AllowDrag = False
        Me.btnSep1.BackColor = System.Drawing.Color.Transparent
        Me.btnSep1.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnSep1.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.Separator
        Me.btnSep1.ButtonText = ""
        Me.btnSep1.Checked = False
        Me.btnSep1.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnSep1.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSep1.DrawEdge = True
        Me.btnSep1.Enabled = False
        Me.btnSep1.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnSep1.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnSep1.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnSep1.GlowEnabled = False
        Me.btnSep1.Image = Nothing
        Me.btnSep1.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.btnSep1.IsForToolStrip = True
        Me.btnSep1.LngId = CType(0, Long)
        Me.btnSep1.Location = New System.Drawing.Point(869, 0)
        Me.btnSep1.Name = "btnSep1"
        Me.btnSep1.PaintBorder = True
        Me.btnSep1.ShowFocus = True
        Me.btnSep1.Size = New System.Drawing.Size(6, 20)
        Me.btnSep1.TabIndex = 80
        Me.btnSep1.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnSep1.ToolTip = ""
        Me.btnSep1.UseFixedBackColor = False
        '
        'btnNotRel
        '
        Me.btnNotRel.AllowDrag = False
        Me.btnNotRel.BackColor = System.Drawing.Color.Transparent
        Me.btnNotRel.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnNotRel.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.LeftRoundedTransparentFix
        Me.btnNotRel.ButtonText = "Not Relevant"
        Me.btnNotRel.Checked = False
        Me.btnNotRel.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.BlueReverse
        Me.btnNotRel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnNotRel.DrawEdge = True
        Me.btnNotRel.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnNotRel.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnNotRel.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNotRel.GlowEnabled = False
        Me.btnNotRel.Image = Nothing
        Me.btnNotRel.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.btnNotRel.IsForToolStrip = True
        Me.btnNotRel.LngId = CType(133, Long)
        Me.btnNotRel.Location = New System.Drawing.Point(875, 0)
        Me.btnNotRel.Name = "btnNotRel"
        Me.btnNotRel.PaintBorder = True
        Me.btnNotRel.ShowFocus = True
        Me.btnNotRel.Size = New System.Drawing.Size(135, 20)
        Me.btnNotRel.TabIndex = 16
        Me.btnNotRel.Text = "Not relevant"
        Me.btnNotRel.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnNotRel.ToolTip = ""
        Me.btnNotRel.UseFixedBackColor = False
        '
        'btnRead
        '
        Me.btnRead.AllowDrag = False
        Me.btnRead.BackColor = System.Drawing.Color.Transparent
        Me.btnRead.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnRead.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.LeftRoundedTransparentFix
        Me.btnRead.ButtonText = "Read"
        Me.btnRead.Checked = False
        Me.btnRead.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Orange
        Me.btnRead.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnRead.DrawEdge = True
        Me.btnRead.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnRead.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnRead.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRead.GlowEnabled = False
        Me.btnRead.Image = Nothing
        Me.btnRead.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.btnRead.IsForToolStrip = True
        Me.btnRead.LngId = CType(74, Long)
        Me.btnRead.Location = New System.Drawing.Point(1010, 0)
        Me.btnRead.Name = "btnRead"
        Me.btnRead.PaintBorder = True
        Me.btnRead.ShowFocus = True
        Me.btnRead.Size = New System.Drawing.Size(113, 20)
        Me.btnRead.TabIndex = 13
        Me.btnRead.Text = "Read"
        Me.btnRead.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnRead.ToolTip = ""
        Me.btnRead.UseFixedBackColor = False
        '
        'pnlLeft
        '
        Me.pnlLeft.BackColor = System.Drawing.Color.White
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(6, 751)
        Me.pnlLeft.TabIndex = 23
        '
        'btnTranslation
        '
        Me.btnTranslation.AllowDrag = False
        Me.btnTranslation.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnTranslation.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.EmailBtn
        Me.btnTranslation.ButtonText = ""
        Me.btnTranslation.Checked = False
        Me.btnTranslation.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Blue
        Me.btnTranslation.DrawEdge = True
        Me.btnTranslation.FixedBackColor = System.Drawing.Color.White
        Me.btnTranslation.FixedMStat = IxsaLix.Controls.Constants.MouseState.MouseState_Normal
        Me.btnTranslation.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.btnTranslation.GlowEnabled = False
        Me.btnTranslation.Image = Nothing
        Me.btnTranslation.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Only_Image
        Me.btnTranslation.LngId = CType(0, Long)
        Me.btnTranslation.Location = New System.Drawing.Point(375, 0)
        Me.btnTranslation.Margin = New System.Windows.Forms.Padding(0)
        Me.btnTranslation.Name = "btnTranslation"
        Me.btnTranslation.PaintBorder = True
        Me.btnTranslation.ShowFocus = True
        Me.btnTranslation.Size = New System.Drawing.Size(159, 24)
        Me.btnTranslation.TabIndex = 48
        Me.btnTranslation.Text = "Translation"
        Me.btnTranslation.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Left
        Me.btnTranslation.ToolTip = ""
        Me.btnTranslation.UseFixedBackColor = False
        '
        'FormPatentView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1123, 771)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.pnlLeft)
        Me.Controls.Add(Me.pnlBottomBar)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(347, 300)
        Me.Name = "FormPatentView"
        Me.Text = "FormPatentView"
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.tableLayoutMain.ResumeLayout(False)
        Me.tableLayoutActions.ResumeLayout(False)
        CType(Me.btnSendPerEMail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnDocComment, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnHLMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnFTLG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnKeywordsMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDocLink, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDownloadPdf, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLegStat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlDocNoIco, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tableLayoutMenu.ResumeLayout(False)
        CType(Me.ToolsToolStripMenuItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ViewToolStripMenuItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tableLayoutFiledPub.ResumeLayout(False)
        Me.tableLayoutOppIpc.ResumeLayout(False)
        CType(Me.lstCpc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnIPCToSarch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstIpc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tableLayoutAppInv.ResumeLayout(False)
        CType(Me.btnInvToSarch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstInventor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnAppToSarch, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstApplicant, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDocCmt.ResumeLayout(False)
        Me.pnlDocCmtTxtBtn.ResumeLayout(False)
        Me.Panel17.ResumeLayout(False)
        CType(Me.btnCnclDocCmt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSaveDocCmt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTopRight.ResumeLayout(False)
        Me.splitRight.Panel1.ResumeLayout(False)
        Me.splitRight.Panel2.ResumeLayout(False)
        CType(Me.splitRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitRight.ResumeLayout(False)
        Me.pnlBottomBar.ResumeLayout(False)
        CType(Me.btnShowDocCmt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnUp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSep1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnNotRel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnRead, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnTranslation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
