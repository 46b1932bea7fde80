<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormOptions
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
        Me.btnApply = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnCancel = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.btnOK = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.tabGeneral = New InavOptionsUi.SipGeneralTabPage()
        Me.pnlGeneral = New System.Windows.Forms.Panel()
        Me.grpPrxySvr = New LngSelect.LocalisedControls.GroupBox()
        Me.btnTestPrxy = New LngSelect.LocalisedControls.SipSimpleButton()
        Me.lblStat = New LngSelect.LocalisedControls.Label()
        Me.txtProxyPwd = New System.Windows.Forms.MaskedTextBox()
        Me.txtProxyAdr = New System.Windows.Forms.TextBox()
        Me.Label6 = New LngSelect.LocalisedControls.Label()
        Me.txtProxyUsr = New System.Windows.Forms.TextBox()
        Me.Label5 = New LngSelect.LocalisedControls.Label()
        Me.Label2 = New LngSelect.LocalisedControls.Label()
        Me.Label4 = New LngSelect.LocalisedControls.Label()
        Me.txtProxyPort = New System.Windows.Forms.TextBox()
        Me.Label3 = New LngSelect.LocalisedControls.Label()
        Me.grpAutologin = New LngSelect.LocalisedControls.GroupBox()
        Me.chkAutoLogin = New InavOptionsUi.SipOptCheckBox()
        Me.Panel21 = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.grpLanguage = New LngSelect.LocalisedControls.GroupBox()
        Me.optLngEnglish = New InavOptionsUi.SipOptRadioButton()
        Me.Panel17 = New System.Windows.Forms.Panel()
        Me.optLngGerman = New InavOptionsUi.SipOptRadioButton()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.tabInternServer = New InavOptionsUi.SipInternServerTabPage()
        Me.pnlInternServer = New System.Windows.Forms.Panel()
        Me.grpMySettings = New LngSelect.LocalisedControls.GroupBox()
        Me.pnlServices = New System.Windows.Forms.Panel()
        Me.Panel28 = New System.Windows.Forms.Panel()
        Me.chkAddFld = New InavOptionsUi.SipOptCheckBox()
        Me.Panel29 = New System.Windows.Forms.Panel()
        Me.Panel26 = New System.Windows.Forms.Panel()
        Me.chkDocCmt = New InavOptionsUi.SipOptCheckBox()
        Me.Panel27 = New System.Windows.Forms.Panel()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.chkCorpAbst = New InavOptionsUi.SipOptCheckBox()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.Panel32 = New System.Windows.Forms.Panel()
        Me.lblServices = New System.Windows.Forms.Label()
        Me.Panel33 = New System.Windows.Forms.Panel()
        Me.Panel24 = New System.Windows.Forms.Panel()
        Me.pnlDbFile = New System.Windows.Forms.Panel()
        Me.txtDbFile = New InavOptionsUi.SipOptTextBox()
        Me.lblDbFile = New LngSelect.LocalisedControls.Label()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.optUseDbFile = New InavOptionsUi.SipOptRadioButton()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.pnlIntSvrAddress = New System.Windows.Forms.Panel()
        Me.txtIntSvrAddress = New InavOptionsUi.SipOptTextBox()
        Me.lblIntSvrAddress = New LngSelect.LocalisedControls.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.optUseInternalServer = New InavOptionsUi.SipOptRadioButton()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.optUseSipServer = New InavOptionsUi.SipOptRadioButton()
        Me.Panel19 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.optUseMySettings = New InavOptionsUi.SipOptRadioButton()
        Me.Panel18 = New System.Windows.Forms.Panel()
        Me.grpNetworkSettings = New LngSelect.LocalisedControls.GroupBox()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.optUseNetworkSettings = New InavOptionsUi.SipOptRadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.btnApply, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnOK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabMain.SuspendLayout()
        Me.tabGeneral.SuspendLayout()
        Me.pnlGeneral.SuspendLayout()
        Me.grpPrxySvr.SuspendLayout()
        CType(Me.btnTestPrxy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAutologin.SuspendLayout()
        Me.grpLanguage.SuspendLayout()
        Me.tabInternServer.SuspendLayout()
        Me.pnlInternServer.SuspendLayout()
        Me.grpMySettings.SuspendLayout()
        Me.pnlServices.SuspendLayout()
        Me.Panel28.SuspendLayout()
        Me.Panel26.SuspendLayout()
        Me.Panel23.SuspendLayout()
        Me.Panel32.SuspendLayout()
        Me.pnlDbFile.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.pnlIntSvrAddress.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.grpNetworkSettings.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnApply
        '
        Me.btnApply.AllowDrag = False
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.BackColor = System.Drawing.Color.Transparent
        Me.btnApply.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnApply.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.SIP2_BUTTONONLY
        Me.btnApply.ButtonText = "Apply"
        Me.btnApply.Checked = False
        Me.btnApply.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Default
        Me.btnApply.DrawEdge = True
        Me.btnApply.Enabled = False
        Me.btnApply.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnApply.FixedMStat = IxsaLix.Controls.Constants.MouseState.MOUSE_NONE
        Me.btnApply.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnApply.GlowEnabled = False
        Me.btnApply.Image = Nothing
        Me.btnApply.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Default
        Me.btnApply.LngId = 1548
        Me.btnApply.Location = New System.Drawing.Point(421, 521)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.PaintBorder = True
        Me.btnApply.ShowFocus = True
        Me.btnApply.Size = New System.Drawing.Size(101, 22)
        Me.btnApply.TabIndex = 1
        Me.btnApply.Text = "Apply"
        Me.btnApply.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnApply.ToolTip = ""
        Me.btnApply.UseFixedBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.AllowDrag = False
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnCancel.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.SIP2_BUTTONONLY
        Me.btnCancel.ButtonText = "Cancel"
        Me.btnCancel.Checked = False
        Me.btnCancel.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Default
        Me.btnCancel.DrawEdge = True
        Me.btnCancel.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnCancel.FixedMStat = IxsaLix.Controls.Constants.MouseState.MOUSE_NONE
        Me.btnCancel.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.GlowEnabled = False
        Me.btnCancel.Image = Nothing
        Me.btnCancel.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Default
        Me.btnCancel.LngId = 24
        Me.btnCancel.Location = New System.Drawing.Point(313, 521)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.PaintBorder = True
        Me.btnCancel.ShowFocus = True
        Me.btnCancel.Size = New System.Drawing.Size(101, 22)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnCancel.ToolTip = ""
        Me.btnCancel.UseFixedBackColor = False
        '
        'btnOK
        '
        Me.btnOK.AllowDrag = False
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.BackColor = System.Drawing.Color.Transparent
        Me.btnOK.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnOK.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.SIP2_BUTTONONLY
        Me.btnOK.ButtonText = "OK"
        Me.btnOK.Checked = False
        Me.btnOK.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Default
        Me.btnOK.DrawEdge = True
        Me.btnOK.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnOK.FixedMStat = IxsaLix.Controls.Constants.MouseState.MOUSE_NONE
        Me.btnOK.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.GlowEnabled = False
        Me.btnOK.Image = Nothing
        Me.btnOK.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Default
        Me.btnOK.LngId = 122
        Me.btnOK.Location = New System.Drawing.Point(204, 521)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.PaintBorder = True
        Me.btnOK.ShowFocus = True
        Me.btnOK.Size = New System.Drawing.Size(101, 22)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnOK.ToolTip = ""
        Me.btnOK.UseFixedBackColor = False
        '
        'tabMain
        '
        Me.tabMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabMain.Controls.Add(Me.tabGeneral)
        Me.tabMain.Controls.Add(Me.tabInternServer)
        Me.tabMain.Location = New System.Drawing.Point(14, 12)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(511, 497)
        Me.tabMain.TabIndex = 0
        '
        'tabGeneral
        '
        Me.tabGeneral.Controls.Add(Me.pnlGeneral)
        Me.tabGeneral.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.tabGeneral.LngId = 2594
        Me.tabGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tabGeneral.Name = "tabGeneral"
        Me.tabGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.tabGeneral.Size = New System.Drawing.Size(503, 471)
        Me.tabGeneral.TabIndex = 1
        Me.tabGeneral.Text = "General"
        Me.tabGeneral.UseVisualStyleBackColor = True
        '
        'pnlGeneral
        '
        Me.pnlGeneral.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlGeneral.Controls.Add(Me.grpPrxySvr)
        Me.pnlGeneral.Controls.Add(Me.grpAutologin)
        Me.pnlGeneral.Controls.Add(Me.Panel10)
        Me.pnlGeneral.Controls.Add(Me.grpLanguage)
        Me.pnlGeneral.Controls.Add(Me.Panel8)
        Me.pnlGeneral.Location = New System.Drawing.Point(22, 18)
        Me.pnlGeneral.Name = "pnlGeneral"
        Me.pnlGeneral.Size = New System.Drawing.Size(456, 418)
        Me.pnlGeneral.TabIndex = 0
        '
        'grpPrxySvr
        '
        Me.grpPrxySvr.Controls.Add(Me.btnTestPrxy)
        Me.grpPrxySvr.Controls.Add(Me.lblStat)
        Me.grpPrxySvr.Controls.Add(Me.txtProxyPwd)
        Me.grpPrxySvr.Controls.Add(Me.txtProxyAdr)
        Me.grpPrxySvr.Controls.Add(Me.Label6)
        Me.grpPrxySvr.Controls.Add(Me.txtProxyUsr)
        Me.grpPrxySvr.Controls.Add(Me.Label5)
        Me.grpPrxySvr.Controls.Add(Me.Label2)
        Me.grpPrxySvr.Controls.Add(Me.Label4)
        Me.grpPrxySvr.Controls.Add(Me.txtProxyPort)
        Me.grpPrxySvr.Controls.Add(Me.Label3)
        Me.grpPrxySvr.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.grpPrxySvr.LngId = 2813
        Me.grpPrxySvr.Location = New System.Drawing.Point(4, 130)
        Me.grpPrxySvr.Name = "grpPrxySvr"
        Me.grpPrxySvr.Size = New System.Drawing.Size(449, 247)
        Me.grpPrxySvr.TabIndex = 10
        Me.grpPrxySvr.TabStop = False
        Me.grpPrxySvr.Text = "Proxy settings"
        '
        'btnTestPrxy
        '
        Me.btnTestPrxy.AllowDrag = False
        Me.btnTestPrxy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTestPrxy.BackColor = System.Drawing.Color.Transparent
        Me.btnTestPrxy.BackgroundGradientStyle = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.btnTestPrxy.ButtonStyle = IxsaLix.Controls.SipSimpleButton.SipSimpleButtonStyle.SIP2_BUTTONONLY
        Me.btnTestPrxy.ButtonText = "check and save proxy settings"
        Me.btnTestPrxy.Checked = False
        Me.btnTestPrxy.ColorStyle = IxsaLix.Controls.Constants.Colors.ColorStyle.Default
        Me.btnTestPrxy.DrawEdge = True
        Me.btnTestPrxy.FixedBackColor = System.Drawing.Color.Transparent
        Me.btnTestPrxy.FixedMStat = IxsaLix.Controls.Constants.MouseState.MOUSE_NONE
        Me.btnTestPrxy.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTestPrxy.GlowEnabled = False
        Me.btnTestPrxy.Image = Nothing
        Me.btnTestPrxy.ImageAlign = IxsaLix.Controls.SipSimpleButton.SipButtonImageAlign.Default
        Me.btnTestPrxy.LngId = 2720
        Me.btnTestPrxy.Location = New System.Drawing.Point(15, 182)
        Me.btnTestPrxy.Name = "btnTestPrxy"
        Me.btnTestPrxy.PaintBorder = True
        Me.btnTestPrxy.ShowFocus = True
        Me.btnTestPrxy.Size = New System.Drawing.Size(315, 22)
        Me.btnTestPrxy.TabIndex = 4
        Me.btnTestPrxy.Text = "check and save proxy settings"
        Me.btnTestPrxy.TextAlign = IxsaLix.Controls.SipSimpleButton.SipButtonTextAlign.Center
        Me.btnTestPrxy.ToolTip = ""
        Me.btnTestPrxy.UseFixedBackColor = False
        '
        'lblStat
        '
        Me.lblStat.AutoSize = True
        Me.lblStat.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblStat.LngId = 0
        Me.lblStat.Location = New System.Drawing.Point(7, 221)
        Me.lblStat.Name = "lblStat"
        Me.lblStat.Size = New System.Drawing.Size(12, 14)
        Me.lblStat.TabIndex = 20
        Me.lblStat.Text = "-"
        '
        'txtProxyPwd
        '
        Me.txtProxyPwd.Location = New System.Drawing.Point(93, 154)
        Me.txtProxyPwd.Name = "txtProxyPwd"
        Me.txtProxyPwd.Size = New System.Drawing.Size(237, 22)
        Me.txtProxyPwd.TabIndex = 19
        Me.txtProxyPwd.UseSystemPasswordChar = True
        '
        'txtProxyAdr
        '
        Me.txtProxyAdr.Location = New System.Drawing.Point(93, 29)
        Me.txtProxyAdr.Name = "txtProxyAdr"
        Me.txtProxyAdr.Size = New System.Drawing.Size(237, 22)
        Me.txtProxyAdr.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Label6.LngId = 2815
        Me.Label6.Location = New System.Drawing.Point(3, 103)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(98, 14)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Authentication"
        '
        'txtProxyUsr
        '
        Me.txtProxyUsr.Location = New System.Drawing.Point(93, 128)
        Me.txtProxyUsr.Name = "txtProxyUsr"
        Me.txtProxyUsr.Size = New System.Drawing.Size(237, 22)
        Me.txtProxyUsr.TabIndex = 13
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Label5.LngId = 0
        Me.Label5.Location = New System.Drawing.Point(12, 157)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(69, 14)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "password"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Label2.LngId = 2814
        Me.Label2.Location = New System.Drawing.Point(21, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 14)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Address"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Label4.LngId = 0
        Me.Label4.Location = New System.Drawing.Point(10, 131)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 14)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "username"
        '
        'txtProxyPort
        '
        Me.txtProxyPort.Location = New System.Drawing.Point(93, 55)
        Me.txtProxyPort.Name = "txtProxyPort"
        Me.txtProxyPort.Size = New System.Drawing.Size(88, 22)
        Me.txtProxyPort.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.Label3.LngId = 1562
        Me.Label3.Location = New System.Drawing.Point(43, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(33, 14)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Port"
        '
        'grpAutologin
        '
        Me.grpAutologin.Controls.Add(Me.chkAutoLogin)
        Me.grpAutologin.Controls.Add(Me.Panel21)
        Me.grpAutologin.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpAutologin.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.grpAutologin.LngId = 0
        Me.grpAutologin.Location = New System.Drawing.Point(0, 75)
        Me.grpAutologin.Name = "grpAutologin"
        Me.grpAutologin.Size = New System.Drawing.Size(456, 45)
        Me.grpAutologin.TabIndex = 8
        Me.grpAutologin.TabStop = False
        Me.grpAutologin.Text = "Auto login"
        '
        'chkAutoLogin
        '
        Me.chkAutoLogin.AutoSize = True
        Me.chkAutoLogin.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkAutoLogin.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.chkAutoLogin.LngId = 7062
        Me.chkAutoLogin.Location = New System.Drawing.Point(26, 18)
        Me.chkAutoLogin.Name = "chkAutoLogin"
        Me.chkAutoLogin.Size = New System.Drawing.Size(63, 24)
        Me.chkAutoLogin.TabIndex = 11
        Me.chkAutoLogin.Text = "active"
        Me.chkAutoLogin.UseVisualStyleBackColor = True
        '
        'Panel21
        '
        Me.Panel21.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel21.Location = New System.Drawing.Point(3, 18)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(23, 24)
        Me.Panel21.TabIndex = 10
        '
        'Panel10
        '
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10.Location = New System.Drawing.Point(0, 50)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(456, 25)
        Me.Panel10.TabIndex = 9
        '
        'grpLanguage
        '
        Me.grpLanguage.Controls.Add(Me.optLngEnglish)
        Me.grpLanguage.Controls.Add(Me.Panel17)
        Me.grpLanguage.Controls.Add(Me.optLngGerman)
        Me.grpLanguage.Controls.Add(Me.Panel16)
        Me.grpLanguage.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpLanguage.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.grpLanguage.LngId = 58
        Me.grpLanguage.Location = New System.Drawing.Point(0, 5)
        Me.grpLanguage.Name = "grpLanguage"
        Me.grpLanguage.Size = New System.Drawing.Size(456, 45)
        Me.grpLanguage.TabIndex = 7
        Me.grpLanguage.TabStop = False
        Me.grpLanguage.Text = "Language"
        '
        'optLngEnglish
        '
        Me.optLngEnglish.AutoSize = True
        Me.optLngEnglish.Dock = System.Windows.Forms.DockStyle.Left
        Me.optLngEnglish.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.optLngEnglish.LngId = 59
        Me.optLngEnglish.Location = New System.Drawing.Point(125, 18)
        Me.optLngEnglish.Name = "optLngEnglish"
        Me.optLngEnglish.Size = New System.Drawing.Size(70, 24)
        Me.optLngEnglish.TabIndex = 11
        Me.optLngEnglish.TabStop = True
        Me.optLngEnglish.Text = "English"
        Me.optLngEnglish.UseVisualStyleBackColor = True
        '
        'Panel17
        '
        Me.Panel17.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel17.Location = New System.Drawing.Point(102, 18)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(23, 24)
        Me.Panel17.TabIndex = 10
        '
        'optLngGerman
        '
        Me.optLngGerman.AutoSize = True
        Me.optLngGerman.Dock = System.Windows.Forms.DockStyle.Left
        Me.optLngGerman.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.optLngGerman.LngId = 0
        Me.optLngGerman.Location = New System.Drawing.Point(26, 18)
        Me.optLngGerman.Name = "optLngGerman"
        Me.optLngGerman.Size = New System.Drawing.Size(76, 24)
        Me.optLngGerman.TabIndex = 9
        Me.optLngGerman.TabStop = True
        Me.optLngGerman.Text = "Deutsch"
        Me.optLngGerman.UseVisualStyleBackColor = True
        '
        'Panel16
        '
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel16.Location = New System.Drawing.Point(3, 18)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(23, 24)
        Me.Panel16.TabIndex = 8
        '
        'Panel8
        '
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(0, 0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(456, 5)
        Me.Panel8.TabIndex = 1
        '
        'tabInternServer
        '
        Me.tabInternServer.Controls.Add(Me.pnlInternServer)
        Me.tabInternServer.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.tabInternServer.LngId = 0
        Me.tabInternServer.Location = New System.Drawing.Point(4, 22)
        Me.tabInternServer.Name = "tabInternServer"
        Me.tabInternServer.Padding = New System.Windows.Forms.Padding(3)
        Me.tabInternServer.Size = New System.Drawing.Size(503, 471)
        Me.tabInternServer.TabIndex = 0
        Me.tabInternServer.Text = "User Distributed Data"
        Me.tabInternServer.UseVisualStyleBackColor = True
        '
        'pnlInternServer
        '
        Me.pnlInternServer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlInternServer.Controls.Add(Me.grpMySettings)
        Me.pnlInternServer.Controls.Add(Me.Panel18)
        Me.pnlInternServer.Controls.Add(Me.grpNetworkSettings)
        Me.pnlInternServer.Controls.Add(Me.Panel1)
        Me.pnlInternServer.Location = New System.Drawing.Point(22, 18)
        Me.pnlInternServer.Name = "pnlInternServer"
        Me.pnlInternServer.Size = New System.Drawing.Size(456, 435)
        Me.pnlInternServer.TabIndex = 0
        '
        'grpMySettings
        '
        Me.grpMySettings.Controls.Add(Me.pnlServices)
        Me.grpMySettings.Controls.Add(Me.Panel32)
        Me.grpMySettings.Controls.Add(Me.Panel24)
        Me.grpMySettings.Controls.Add(Me.pnlDbFile)
        Me.grpMySettings.Controls.Add(Me.Panel12)
        Me.grpMySettings.Controls.Add(Me.Panel13)
        Me.grpMySettings.Controls.Add(Me.Panel14)
        Me.grpMySettings.Controls.Add(Me.pnlIntSvrAddress)
        Me.grpMySettings.Controls.Add(Me.Panel7)
        Me.grpMySettings.Controls.Add(Me.Panel5)
        Me.grpMySettings.Controls.Add(Me.Panel6)
        Me.grpMySettings.Controls.Add(Me.Panel4)
        Me.grpMySettings.Controls.Add(Me.Panel3)
        Me.grpMySettings.Controls.Add(Me.Panel2)
        Me.grpMySettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpMySettings.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.grpMySettings.LngId = 0
        Me.grpMySettings.Location = New System.Drawing.Point(0, 65)
        Me.grpMySettings.Name = "grpMySettings"
        Me.grpMySettings.Size = New System.Drawing.Size(456, 370)
        Me.grpMySettings.TabIndex = 17
        Me.grpMySettings.TabStop = False
        Me.grpMySettings.Text = "My Settings"
        '
        'pnlServices
        '
        Me.pnlServices.AutoScroll = True
        Me.pnlServices.Controls.Add(Me.Panel28)
        Me.pnlServices.Controls.Add(Me.Panel26)
        Me.pnlServices.Controls.Add(Me.Panel23)
        Me.pnlServices.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlServices.Location = New System.Drawing.Point(3, 227)
        Me.pnlServices.Name = "pnlServices"
        Me.pnlServices.Size = New System.Drawing.Size(450, 140)
        Me.pnlServices.TabIndex = 24
        '
        'Panel28
        '
        Me.Panel28.Controls.Add(Me.chkAddFld)
        Me.Panel28.Controls.Add(Me.Panel29)
        Me.Panel28.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel28.Location = New System.Drawing.Point(0, 40)
        Me.Panel28.Name = "Panel28"
        Me.Panel28.Size = New System.Drawing.Size(450, 20)
        Me.Panel28.TabIndex = 19
        '
        'chkAddFld
        '
        Me.chkAddFld.AutoSize = True
        Me.chkAddFld.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkAddFld.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkAddFld.LngId = 1582
        Me.chkAddFld.Location = New System.Drawing.Point(47, 0)
        Me.chkAddFld.Name = "chkAddFld"
        Me.chkAddFld.Size = New System.Drawing.Size(403, 17)
        Me.chkAddFld.TabIndex = 15
        Me.chkAddFld.Text = "Additional Fields"
        Me.chkAddFld.UseVisualStyleBackColor = True
        '
        'Panel29
        '
        Me.Panel29.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel29.Location = New System.Drawing.Point(0, 0)
        Me.Panel29.Name = "Panel29"
        Me.Panel29.Size = New System.Drawing.Size(47, 20)
        Me.Panel29.TabIndex = 9
        '
        'Panel26
        '
        Me.Panel26.Controls.Add(Me.chkDocCmt)
        Me.Panel26.Controls.Add(Me.Panel27)
        Me.Panel26.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel26.Location = New System.Drawing.Point(0, 20)
        Me.Panel26.Name = "Panel26"
        Me.Panel26.Size = New System.Drawing.Size(450, 20)
        Me.Panel26.TabIndex = 18
        '
        'chkDocCmt
        '
        Me.chkDocCmt.AutoSize = True
        Me.chkDocCmt.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkDocCmt.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkDocCmt.LngId = 2428
        Me.chkDocCmt.Location = New System.Drawing.Point(47, 0)
        Me.chkDocCmt.Name = "chkDocCmt"
        Me.chkDocCmt.Size = New System.Drawing.Size(403, 17)
        Me.chkDocCmt.TabIndex = 14
        Me.chkDocCmt.Text = "Document comment"
        Me.chkDocCmt.UseVisualStyleBackColor = True
        '
        'Panel27
        '
        Me.Panel27.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel27.Location = New System.Drawing.Point(0, 0)
        Me.Panel27.Name = "Panel27"
        Me.Panel27.Size = New System.Drawing.Size(47, 20)
        Me.Panel27.TabIndex = 9
        '
        'Panel23
        '
        Me.Panel23.Controls.Add(Me.chkCorpAbst)
        Me.Panel23.Controls.Add(Me.Panel25)
        Me.Panel23.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel23.Location = New System.Drawing.Point(0, 0)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(450, 20)
        Me.Panel23.TabIndex = 17
        '
        'chkCorpAbst
        '
        Me.chkCorpAbst.AutoSize = True
        Me.chkCorpAbst.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkCorpAbst.Font = New System.Drawing.Font("Verdana", 8.25!)
        Me.chkCorpAbst.LngId = 2429
        Me.chkCorpAbst.Location = New System.Drawing.Point(47, 0)
        Me.chkCorpAbst.Name = "chkCorpAbst"
        Me.chkCorpAbst.Size = New System.Drawing.Size(403, 17)
        Me.chkCorpAbst.TabIndex = 13
        Me.chkCorpAbst.Text = "Corporate Abstract"
        Me.chkCorpAbst.UseVisualStyleBackColor = True
        '
        'Panel25
        '
        Me.Panel25.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel25.Location = New System.Drawing.Point(0, 0)
        Me.Panel25.Name = "Panel25"
        Me.Panel25.Size = New System.Drawing.Size(47, 20)
        Me.Panel25.TabIndex = 9
        '
        'Panel32
        '
        Me.Panel32.Controls.Add(Me.lblServices)
        Me.Panel32.Controls.Add(Me.Panel33)
        Me.Panel32.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel32.Location = New System.Drawing.Point(3, 207)
        Me.Panel32.Name = "Panel32"
        Me.Panel32.Size = New System.Drawing.Size(450, 20)
        Me.Panel32.TabIndex = 25
        '
        'lblServices
        '
        Me.lblServices.AutoSize = True
        Me.lblServices.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblServices.Location = New System.Drawing.Point(23, 0)
        Me.lblServices.Name = "lblServices"
        Me.lblServices.Size = New System.Drawing.Size(59, 14)
        Me.lblServices.TabIndex = 9
        Me.lblServices.Text = "Services"
        '
        'Panel33
        '
        Me.Panel33.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel33.Location = New System.Drawing.Point(0, 0)
        Me.Panel33.Name = "Panel33"
        Me.Panel33.Size = New System.Drawing.Size(23, 20)
        Me.Panel33.TabIndex = 8
        '
        'Panel24
        '
        Me.Panel24.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel24.Location = New System.Drawing.Point(3, 196)
        Me.Panel24.Name = "Panel24"
        Me.Panel24.Size = New System.Drawing.Size(450, 11)
        Me.Panel24.TabIndex = 23
        '
        'pnlDbFile
        '
        Me.pnlDbFile.Controls.Add(Me.txtDbFile)
        Me.pnlDbFile.Controls.Add(Me.lblDbFile)
        Me.pnlDbFile.Controls.Add(Me.Panel11)
        Me.pnlDbFile.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDbFile.Location = New System.Drawing.Point(3, 176)
        Me.pnlDbFile.Name = "pnlDbFile"
        Me.pnlDbFile.Size = New System.Drawing.Size(450, 20)
        Me.pnlDbFile.TabIndex = 22
        '
        'txtDbFile
        '
        Me.txtDbFile.AllowDrop = True
        Me.txtDbFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDbFile.Location = New System.Drawing.Point(124, 0)
        Me.txtDbFile.Name = "txtDbFile"
        Me.txtDbFile.Size = New System.Drawing.Size(326, 22)
        Me.txtDbFile.TabIndex = 9
        '
        'lblDbFile
        '
        Me.lblDbFile.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblDbFile.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblDbFile.LngId = 0
        Me.lblDbFile.Location = New System.Drawing.Point(47, 0)
        Me.lblDbFile.Name = "lblDbFile"
        Me.lblDbFile.Size = New System.Drawing.Size(77, 20)
        Me.lblDbFile.TabIndex = 8
        Me.lblDbFile.Text = "File path:"
        Me.lblDbFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel11
        '
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel11.Location = New System.Drawing.Point(0, 0)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(47, 20)
        Me.Panel11.TabIndex = 7
        '
        'Panel12
        '
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel12.Location = New System.Drawing.Point(3, 169)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(450, 7)
        Me.Panel12.TabIndex = 21
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.optUseDbFile)
        Me.Panel13.Controls.Add(Me.Panel22)
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel13.Location = New System.Drawing.Point(3, 149)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(450, 20)
        Me.Panel13.TabIndex = 20
        '
        'optUseDbFile
        '
        Me.optUseDbFile.AutoSize = True
        Me.optUseDbFile.Dock = System.Windows.Forms.DockStyle.Left
        Me.optUseDbFile.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.optUseDbFile.LngId = 0
        Me.optUseDbFile.Location = New System.Drawing.Point(23, 0)
        Me.optUseDbFile.Name = "optUseDbFile"
        Me.optUseDbFile.Size = New System.Drawing.Size(88, 20)
        Me.optUseDbFile.TabIndex = 10
        Me.optUseDbFile.TabStop = True
        Me.optUseDbFile.Text = "Data path"
        Me.optUseDbFile.UseVisualStyleBackColor = True
        '
        'Panel22
        '
        Me.Panel22.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel22.Location = New System.Drawing.Point(0, 0)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(23, 20)
        Me.Panel22.TabIndex = 9
        '
        'Panel14
        '
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel14.Location = New System.Drawing.Point(3, 135)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(450, 14)
        Me.Panel14.TabIndex = 19
        '
        'pnlIntSvrAddress
        '
        Me.pnlIntSvrAddress.Controls.Add(Me.txtIntSvrAddress)
        Me.pnlIntSvrAddress.Controls.Add(Me.lblIntSvrAddress)
        Me.pnlIntSvrAddress.Controls.Add(Me.Panel9)
        Me.pnlIntSvrAddress.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlIntSvrAddress.Location = New System.Drawing.Point(3, 115)
        Me.pnlIntSvrAddress.Name = "pnlIntSvrAddress"
        Me.pnlIntSvrAddress.Size = New System.Drawing.Size(450, 20)
        Me.pnlIntSvrAddress.TabIndex = 18
        '
        'txtIntSvrAddress
        '
        Me.txtIntSvrAddress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtIntSvrAddress.Location = New System.Drawing.Point(124, 0)
        Me.txtIntSvrAddress.Name = "txtIntSvrAddress"
        Me.txtIntSvrAddress.Size = New System.Drawing.Size(326, 22)
        Me.txtIntSvrAddress.TabIndex = 9
        '
        'lblIntSvrAddress
        '
        Me.lblIntSvrAddress.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblIntSvrAddress.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.lblIntSvrAddress.LngId = 0
        Me.lblIntSvrAddress.Location = New System.Drawing.Point(47, 0)
        Me.lblIntSvrAddress.Name = "lblIntSvrAddress"
        Me.lblIntSvrAddress.Size = New System.Drawing.Size(77, 20)
        Me.lblIntSvrAddress.TabIndex = 8
        Me.lblIntSvrAddress.Text = "Ip address:"
        Me.lblIntSvrAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel9
        '
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel9.Location = New System.Drawing.Point(0, 0)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(47, 20)
        Me.Panel9.TabIndex = 7
        '
        'Panel7
        '
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(3, 108)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(450, 7)
        Me.Panel7.TabIndex = 17
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.optUseInternalServer)
        Me.Panel5.Controls.Add(Me.Panel20)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(3, 88)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(450, 20)
        Me.Panel5.TabIndex = 16
        '
        'optUseInternalServer
        '
        Me.optUseInternalServer.AutoSize = True
        Me.optUseInternalServer.Dock = System.Windows.Forms.DockStyle.Left
        Me.optUseInternalServer.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.optUseInternalServer.LngId = 0
        Me.optUseInternalServer.Location = New System.Drawing.Point(23, 0)
        Me.optUseInternalServer.Name = "optUseInternalServer"
        Me.optUseInternalServer.Size = New System.Drawing.Size(152, 20)
        Me.optUseInternalServer.TabIndex = 10
        Me.optUseInternalServer.TabStop = True
        Me.optUseInternalServer.Text = "Internal data server"
        Me.optUseInternalServer.UseVisualStyleBackColor = True
        '
        'Panel20
        '
        Me.Panel20.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel20.Location = New System.Drawing.Point(0, 0)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(23, 20)
        Me.Panel20.TabIndex = 9
        '
        'Panel6
        '
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(3, 74)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(450, 14)
        Me.Panel6.TabIndex = 15
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.optUseSipServer)
        Me.Panel4.Controls.Add(Me.Panel19)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(3, 54)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(450, 20)
        Me.Panel4.TabIndex = 14
        '
        'optUseSipServer
        '
        Me.optUseSipServer.AutoSize = True
        Me.optUseSipServer.Dock = System.Windows.Forms.DockStyle.Left
        Me.optUseSipServer.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.optUseSipServer.LngId = 0
        Me.optUseSipServer.Location = New System.Drawing.Point(23, 0)
        Me.optUseSipServer.Name = "optUseSipServer"
        Me.optUseSipServer.Size = New System.Drawing.Size(121, 20)
        Me.optUseSipServer.TabIndex = 9
        Me.optUseSipServer.TabStop = True
        Me.optUseSipServer.Text = "Sip data server"
        Me.optUseSipServer.UseVisualStyleBackColor = True
        '
        'Panel19
        '
        Me.Panel19.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel19.Location = New System.Drawing.Point(0, 0)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(23, 20)
        Me.Panel19.TabIndex = 8
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(3, 40)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(450, 14)
        Me.Panel3.TabIndex = 13
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.optUseMySettings)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(3, 18)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(450, 22)
        Me.Panel2.TabIndex = 12
        '
        'optUseMySettings
        '
        Me.optUseMySettings.AutoSize = True
        Me.optUseMySettings.Dock = System.Windows.Forms.DockStyle.Left
        Me.optUseMySettings.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.optUseMySettings.LngId = 0
        Me.optUseMySettings.Location = New System.Drawing.Point(0, 0)
        Me.optUseMySettings.Name = "optUseMySettings"
        Me.optUseMySettings.Size = New System.Drawing.Size(187, 22)
        Me.optUseMySettings.TabIndex = 2
        Me.optUseMySettings.TabStop = True
        Me.optUseMySettings.Text = "Use user defined settings"
        Me.optUseMySettings.UseVisualStyleBackColor = True
        '
        'Panel18
        '
        Me.Panel18.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel18.Location = New System.Drawing.Point(0, 45)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(456, 20)
        Me.Panel18.TabIndex = 16
        '
        'grpNetworkSettings
        '
        Me.grpNetworkSettings.Controls.Add(Me.Panel15)
        Me.grpNetworkSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpNetworkSettings.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.grpNetworkSettings.LngId = 0
        Me.grpNetworkSettings.Location = New System.Drawing.Point(0, 5)
        Me.grpNetworkSettings.Name = "grpNetworkSettings"
        Me.grpNetworkSettings.Size = New System.Drawing.Size(456, 40)
        Me.grpNetworkSettings.TabIndex = 13
        Me.grpNetworkSettings.TabStop = False
        Me.grpNetworkSettings.Text = "Network Settings"
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.optUseNetworkSettings)
        Me.Panel15.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel15.Location = New System.Drawing.Point(3, 18)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(450, 20)
        Me.Panel15.TabIndex = 15
        '
        'optUseNetworkSettings
        '
        Me.optUseNetworkSettings.AutoSize = True
        Me.optUseNetworkSettings.Dock = System.Windows.Forms.DockStyle.Left
        Me.optUseNetworkSettings.Font = New System.Drawing.Font("Verdana", 9.0!)
        Me.optUseNetworkSettings.LngId = 0
        Me.optUseNetworkSettings.Location = New System.Drawing.Point(0, 0)
        Me.optUseNetworkSettings.Name = "optUseNetworkSettings"
        Me.optUseNetworkSettings.Size = New System.Drawing.Size(160, 20)
        Me.optUseNetworkSettings.TabIndex = 1
        Me.optUseNetworkSettings.TabStop = True
        Me.optUseNetworkSettings.Text = "Use network settings"
        Me.optUseNetworkSettings.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(456, 5)
        Me.Panel1.TabIndex = 0
        '
        'FormOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(539, 555)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.tabMain)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.Name = "FormOptions"
        Me.RememberPosition = False
        Me.Text = "Options"
        CType(Me.btnApply, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnOK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabMain.ResumeLayout(False)
        Me.tabGeneral.ResumeLayout(False)
        Me.pnlGeneral.ResumeLayout(False)
        Me.grpPrxySvr.ResumeLayout(False)
        Me.grpPrxySvr.PerformLayout()
        CType(Me.btnTestPrxy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAutologin.ResumeLayout(False)
        Me.grpAutologin.PerformLayout()
        Me.grpLanguage.ResumeLayout(False)
        Me.grpLanguage.PerformLayout()
        Me.tabInternServer.ResumeLayout(False)
        Me.pnlInternServer.ResumeLayout(False)
        Me.grpMySettings.ResumeLayout(False)
        Me.pnlServices.ResumeLayout(False)
        Me.Panel28.ResumeLayout(False)
        Me.Panel28.PerformLayout()
        Me.Panel26.ResumeLayout(False)
        Me.Panel26.PerformLayout()
        Me.Panel23.ResumeLayout(False)
        Me.Panel23.PerformLayout()
        Me.Panel32.ResumeLayout(False)
        Me.Panel32.PerformLayout()
        Me.pnlDbFile.ResumeLayout(False)
        Me.pnlDbFile.PerformLayout()
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.pnlIntSvrAddress.ResumeLayout(False)
        Me.pnlIntSvrAddress.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.grpNetworkSettings.ResumeLayout(False)
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents tabInternServer As SipInternServerTabPage
    Friend WithEvents pnlInternServer As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnApply As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnCancel As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents btnOK As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents tabGeneral As SipGeneralTabPage
    Friend WithEvents pnlGeneral As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents optLngEnglish As SipOptRadioButton
    Friend WithEvents Panel17 As System.Windows.Forms.Panel
    Friend WithEvents optLngGerman As SipOptRadioButton
    Friend WithEvents Panel16 As System.Windows.Forms.Panel
    Friend WithEvents grpLanguage As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents grpAutologin As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents chkAutoLogin As SipOptCheckBox
    Friend WithEvents Panel21 As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents grpNetworkSettings As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents Panel15 As System.Windows.Forms.Panel
    Friend WithEvents optUseNetworkSettings As SipOptRadioButton
    Friend WithEvents grpMySettings As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents pnlDbFile As System.Windows.Forms.Panel
    Friend WithEvents txtDbFile As SipOptTextBox
    Friend WithEvents lblDbFile As LngSelect.LocalisedControls.Label
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents pnlIntSvrAddress As System.Windows.Forms.Panel
    Friend WithEvents txtIntSvrAddress As SipOptTextBox
    Friend WithEvents lblIntSvrAddress As LngSelect.LocalisedControls.Label
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents optUseMySettings As SipOptRadioButton
    Friend WithEvents Panel18 As System.Windows.Forms.Panel
    Friend WithEvents optUseDbFile As SipOptRadioButton
    Friend WithEvents Panel22 As System.Windows.Forms.Panel
    Friend WithEvents optUseInternalServer As SipOptRadioButton
    Friend WithEvents Panel20 As System.Windows.Forms.Panel
    Friend WithEvents optUseSipServer As SipOptRadioButton
    Friend WithEvents Panel19 As System.Windows.Forms.Panel
    Friend WithEvents grpPrxySvr As LngSelect.LocalisedControls.GroupBox
    Friend WithEvents txtProxyPwd As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtProxyAdr As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As LngSelect.LocalisedControls.Label
    Friend WithEvents txtProxyUsr As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As LngSelect.LocalisedControls.Label
    Friend WithEvents Label2 As LngSelect.LocalisedControls.Label
    Friend WithEvents Label4 As LngSelect.LocalisedControls.Label
    Friend WithEvents txtProxyPort As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As LngSelect.LocalisedControls.Label
    Friend WithEvents lblStat As LngSelect.LocalisedControls.Label
    Friend WithEvents btnTestPrxy As LngSelect.LocalisedControls.SipSimpleButton
    Friend WithEvents Panel24 As System.Windows.Forms.Panel
    Friend WithEvents Panel32 As System.Windows.Forms.Panel
    Friend WithEvents lblServices As System.Windows.Forms.Label
    Friend WithEvents Panel33 As System.Windows.Forms.Panel
    Friend WithEvents pnlServices As System.Windows.Forms.Panel
    Friend WithEvents Panel28 As System.Windows.Forms.Panel
    Friend WithEvents chkAddFld As SipOptCheckBox
    Friend WithEvents Panel29 As System.Windows.Forms.Panel
    Friend WithEvents Panel26 As System.Windows.Forms.Panel
    Friend WithEvents chkDocCmt As SipOptCheckBox
    Friend WithEvents Panel27 As System.Windows.Forms.Panel
    Friend WithEvents Panel23 As System.Windows.Forms.Panel
    Friend WithEvents chkCorpAbst As SipOptCheckBox
    Friend WithEvents Panel25 As System.Windows.Forms.Panel
End Class
