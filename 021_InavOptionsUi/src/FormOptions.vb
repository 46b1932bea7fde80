' Runs an options dialog. On load it builds the tab pages, with the general tab only when the form
' is portable, and calls Init on every option tab page. It fills the proxy fields from the default
' proxy configuration and hooks the OptionChange event of every nested options control, so edits
' are collected in mChangeList and enable Apply. OK and Cancel hide the form rather than close it,
' and ShowDialog returns the result they stored. Saving is passed to each tab page. A language
' change restarts the process. The proxy test checks and stores the proxy settings on its own.
Imports INavOptions
Imports SipServerComm
Imports IxsaLix.Controls
Imports IxsaLix.Controls.Constants
Imports IxsaLix.Handlers
Imports IxsaLix.Forms.SipFormKeyInput
Imports IxsaLix.Win32

Public Class FormOptions
    Inherits IxsaLix.Forms.SipSimpleForm

    'MAIN - PROPERTIES

    Private mServerNetworkOptions As ServerOptions
    Public Property ServerNetworkOptions() As ServerOptions
        Get
            Return mServerNetworkOptions
        End Get
        Set(ByVal value As ServerOptions)
            mServerNetworkOptions = value
        End Set
    End Property

    Private mIsPortable As Boolean = False
    Public Property IsPortable() As Boolean
        Get
            Return mIsPortable
        End Get
        Set(ByVal value As Boolean)
            mIsPortable = value
        End Set
    End Property

    ''' <summary>
    ''' ShowDialog returns this value, not the base result. It stays None unless the OK or Cancel
    ''' path runs before the form is hidden.
    ''' </summary>
    Private mDialogResult As DialogResult = Windows.Forms.DialogResult.None

    Private Sub FormOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Icon = My.Resources.options

        AddKeyCombination(New KeyCombination(System.Windows.Forms.Keys.Escape, Keys.None))
        AddKeyCombination(New KeyCombination(System.Windows.Forms.Keys.Enter, Keys.None))

        InitTabPages()
        InitProxyInfo()

        ' Handlers are attached only after the tab pages and proxy fields are filled, so values
        ' set during setup are not recorded as user changes.
        mChangeList.Clear()
        AddChangeEvents(Me.tabMain)
    End Sub

    ''' <summary>
    ''' The base call blocks until the form is hidden. The value returned is whatever INVOKE_DoOK or
    ''' INVOKE_DoCancel stored.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal parWnd As System.Windows.Forms.IWin32Window) As DialogResult
        mDialogResult = DialogResult.None

        MyBase.ShowDialog(parWnd)

        Return mDialogResult
    End Function

    ''' <summary>
    ''' Runs from Load, so IsPortable must be set before the form is shown to decide whether the
    ''' general tab appears.
    ''' </summary>
    Private Sub InitTabPages()
        Me.tabMain.TabPages.Clear()

        If IsPortable = True Then
            Me.tabMain.TabPages.Add(Me.tabGeneral)
        End If
        Me.tabMain.TabPages.Add(Me.tabInternServer)

        'Init child controls
        Dim page As LngSelect.LocalisedControls.TabPage

        For Each page In Me.tabMain.Controls
            If TypeOf page Is ISipOptionTabPage Then
                DirectCast(page, ISipOptionTabPage).Init(Me)
            End If
        Next
    End Sub

    Private Sub FormInput_KeyCombinataionPressed(ByVal k As KeyCombination) Handles MyBase.KeyCombinataionPressed
        If k.Key1 = Windows.Forms.Keys.Escape Then
            DoCancel()
        ElseIf k.Key1 = Windows.Forms.Keys.Enter Then
            DoOK(True)
        End If
    End Sub

    Dim mChangeList As New List(Of Control)

    ''' <summary>
    ''' Walks the whole control tree depth-first, so options controls nested in group boxes or
    ''' panels are also hooked.
    ''' </summary>
    Private Sub AddChangeEvents(ByVal parCtrl As Control)
        Dim ctrl As Control

        For Each ctrl In parCtrl.Controls
            If TypeOf ctrl Is ISipOptionsControl Then
                AddHandler DirectCast(ctrl, ISipOptionsControl).OptionChange, AddressOf OptCtrl_OptionChange
            End If

            AddChangeEvents(ctrl)
        Next
    End Sub

    ''' <summary>
    ''' Each control is recorded at most once, however often it fires. INVOKE_DoOK later checks this
    ''' list for the language controls.
    ''' </summary>
    Private Sub OptCtrl_OptionChange(ByVal sender As ISipOptionsControl)
        Dim ctrl As Control = DirectCast(sender, Control)
        If mChangeList.Contains(ctrl) = False Then
            mChangeList.Add(ctrl)
        End If

        Me.btnApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Marshals onto the form's thread when called from another thread. Otherwise it saves
    ''' directly.
    ''' </summary>
    Private Sub DoOK(ByVal doClose As Boolean)
        If Me.InvokeRequired = True Then
            Me.Invoke(New OneParameterHandler(AddressOf INVOKE_DoOK), doClose)
        Else
            INVOKE_DoOK(doClose)
        End If
    End Sub

    ''' <summary>
    ''' Saving happens before the result is set. With doClose False (Apply), the form stays open,
    ''' but a recorded change to either language option still triggers a restart through
    ''' PortableProcess.
    ''' </summary>
    Private Sub INVOKE_DoOK(ByVal doClose As Boolean)
        SaveOptions()
        mDialogResult = Windows.Forms.DialogResult.OK
        If doClose = True Then Me.Hide()

        If mChangeList.Contains(Me.optLngEnglish) Or mChangeList.Contains(Me.optLngGerman) Then
            Dim p As New PortableProcess
            p.Restart()
        End If
    End Sub

    ''' <summary>
    ''' Control.Invoke runs synchronously even when already on the UI thread, so this path works
    ''' from any caller.
    ''' </summary>
    Private Sub DoCancel()
        Me.Invoke(New NoParameterHandler(AddressOf INVOKE_DoCancel))
    End Sub

    Private Sub INVOKE_DoCancel()
        mDialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        DoOK(True)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DoCancel()
    End Sub

    ''' <summary>
    ''' Apply saves without hiding the form. The button stays disabled until another OptionChange
    ''' fires.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        DoOK(False)
        Me.btnApply.Enabled = False
    End Sub

    Private Sub SaveOptions()
        Dim page As LngSelect.LocalisedControls.TabPage

        For Each page In Me.tabMain.Controls
            If TypeOf page Is ISipOptionTabPage Then
                DirectCast(page, ISipOptionTabPage).SaveOptions()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Disabled until a proxy field is edited again. After a failed test, OK, Cancel and Apply stay
    ''' disabled until a test succeeds. The Escape and Enter keys still reach DoCancel and DoOK.
    ''' </summary>
    Private Sub btnTestPrxy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestPrxy.Click
        Me.btnTestPrxy.Enabled = False
        If SveProxyInfo() Then
            Me.btnOK.Enabled = True
            Me.btnCancel.Enabled = True
            Me.btnApply.Enabled = True
        Else
            Me.btnOK.Enabled = False
            Me.btnCancel.Enabled = False
            Me.btnApply.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Builds a new proxy config from the fields and tests it. An empty port box gives 80. "8080"
    ''' gives 8080. Text that Integer.TryParse rejects stops with a status message and returns
    ''' False. The emptiness check uses the untrimmed text, so a port of only spaces reaches
    ''' TryParse and fails.
    ''' </summary>
    Private Function SveProxyInfo() As Boolean
        Dim newConfig As MessageCompClient.ProxyConfig = New MessageCompClient.ProxyConfig()

        newConfig.Adress = Me.txtProxyAdr.Text.Trim()
        If String.IsNullOrEmpty(Me.txtProxyPort.Text) Then
            newConfig.Port = 80
        Else
            Dim port As Integer
            If Not Integer.TryParse(Me.txtProxyPort.Text.Trim(), port) Then
                Me.lblStat.Text = "Invalid port. Check your settings."
                Return False
            End If
            newConfig.Port = port
        End If
        newConfig.UserName = Me.txtProxyUsr.Text.Trim()
        newConfig.Password = Me.txtProxyPwd.Text.Trim()

        ' A blank address turns the proxy off, and the direct connection is still tested.
        newConfig.UseProxy = Not String.IsNullOrEmpty(newConfig.Adress)

        Dim proxy As System.Net.IWebProxy = newConfig.GetProxy()
        Dim success As Boolean

        Me.lblStat.Text = ""
        Try
            success = MessageCompClient.ProxyConfig.TestProxy("http://www.downloads.example/download/inav/downMsg.txt", proxy)
        Catch ex As Exception
            Me.lblStat.Text = "Cannot connect:" & ex.Message
            Return False
        End Try

        ' The proxy is applied process-wide and persisted only when the test succeeds. A failed or
        ' throwing test leaves the previous settings in place.
        If success Then
            'Success
            MessageCompClient.ProxyConfig.SetGlobalProxy(proxy)
            Me.lblStat.Text = "successful connected with current proxy-configuration!"
            SaveProxyConfig(newConfig)
            Return True
        Else
            Me.lblStat.Text = "Cannot connect to server. Check your settings."
            Return False
        End If
    End Function

    ''' <summary>
    ''' Setting these texts fires the TextChanged handlers, which enable the test button. The port
    ''' is shown as its number, for example 80 as "80".
    ''' </summary>
    Private Sub InitProxyInfo()
        Me.txtProxyAdr.Text = MessageCompClient.ProxyConfig.Default.Adress
        Me.txtProxyPort.Text = MessageCompClient.ProxyConfig.Default.Port.ToString()
        Me.txtProxyUsr.Text = MessageCompClient.ProxyConfig.Default.UserName
        Me.txtProxyPwd.Text = MessageCompClient.ProxyConfig.Default.Password
        Me.lblStat.Text = ""
    End Sub

    Private Sub txtProxyAdr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProxyAdr.TextChanged
        Me.btnTestPrxy.Enabled = True
    End Sub

    Private Sub txtProxyPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProxyPort.TextChanged
        ' Any non-numeric text empties the whole box, so typing "8a" clears it. IsNumeric accepts
        ' forms such as "80.5" that Integer.TryParse rejects, and those fail later in
        ' SveProxyInfo.
        If Not IsNumeric(Me.txtProxyPort.Text) Then
            Me.txtProxyPort.Text = ""
        End If
        Me.btnTestPrxy.Enabled = True
    End Sub

    Private Sub txtProxyUsr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProxyUsr.TextChanged
        Me.btnTestPrxy.Enabled = True
    End Sub

    ''' <summary>
    ''' A keystroke the mask rejects also counts as an edit and re-enables the test.
    ''' </summary>
    Private Sub txtProxyPwd_MaskInputRejected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MaskInputRejectedEventArgs) Handles txtProxyPwd.MaskInputRejected
        Me.btnTestPrxy.Enabled = True
    End Sub

    Private Sub txtProxyPwd_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProxyPwd.TextChanged
        Me.btnTestPrxy.Enabled = True
    End Sub

    ''' <summary>
    ''' Writes the tested configuration to storage through INavOptions.ProxyConfig.
    ''' </summary>
    Private Sub SaveProxyConfig(ByVal config As MessageCompClient.ProxyConfig)
        INavOptions.ProxyConfig.SaveProxyConfig(config)
    End Sub

End Class
