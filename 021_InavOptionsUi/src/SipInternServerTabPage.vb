' Binds this tab page to controls owned by a FormOptions instance and lets the user choose between
' network-distributed settings and their own. Their own settings offer three sources (1, 2, 3),
' each with an address or file field, plus three service checkboxes. Init copies the control and
' options references, then either locks everything in network mode (999) or loads the stored
' option string and service list. SetCtrlsEnabled keeps each radio's checked and changed flags
' equal, so SaveServerOptions can derive the stored option code from IsChanged alone. Init must
' run before any handler fires, because every field starts as Nothing.
Imports LngSelect.LocalisedControls
Imports IxsaLix.Diagnostics
Public Class SipInternServerTabPage
    Inherits TabPage
    Implements ISipOptionTabPage

    'Controls
    Private WithEvents optUseNetworkSettings As SipOptRadioButton
    Private WithEvents optUseMySettings As SipOptRadioButton
    Private WithEvents optUseSipServer As SipOptRadioButton
    Private WithEvents optUseInternServer As SipOptRadioButton
    Private WithEvents optUseDbFile As SipOptRadioButton
    Private chkCorpAbst As SipOptCheckBox
    Private chkDocCmt As SipOptCheckBox
    Private chkAddFld As SipOptCheckBox
    Private pnlIntSvrAddress As Panel
    Private pnlDbFile As Panel
    Private pnlServices As Panel
    Private WithEvents txtDbFile As SipOptTextBox
    Private txtIntSvrAddress As SipOptTextBox
    Private mServerNetworkOptions As SipServerComm.ServerOptions = Nothing
    Private mServerUserOptions As SipServerComm.ServerOptions = Nothing

    Sub Init(optForm As FormOptions) Implements ISipOptionTabPage.Init
        optUseNetworkSettings = optForm.optUseNetworkSettings
        optUseMySettings = optForm.optUseMySettings
        optUseSipServer = optForm.optUseSipServer
        optUseInternServer = optForm.optUseInternalServer
        optUseDbFile = optForm.optUseDbFile
        chkCorpAbst = optForm.chkCorpAbst
        chkDocCmt = optForm.chkDocCmt
        chkAddFld = optForm.chkAddFld
        pnlIntSvrAddress = optForm.pnlIntSvrAddress
        pnlDbFile = optForm.pnlDbFile
        pnlServices = optForm.pnlServices
        txtDbFile = optForm.txtDbFile
        txtIntSvrAddress = optForm.txtIntSvrAddress
        mServerNetworkOptions = optForm.ServerNetworkOptions
        mServerUserOptions = SipServerComm.ServerUserOptions.UserOptions

        If (mServerUserOptions.DownloadNetworkDistributedData) Or (mServerNetworkOptions.ForceUseNtwDistributedData) Then
            optUseMySettings.SetIsChecked(False)
            optUseNetworkSettings.SetIsChecked(True)
            SetCtrlsEnabled(999)
        Else
            optUseMySettings.SetIsChecked(True)
            optUseNetworkSettings.SetIsChecked(False)
            ' With isLcl True, showChange is False, so the source is applied through
            ' SetCtrlsEnabled instead of setting Checked, which would raise the radio handlers.
            InitOptions(True)
        End If

        If (mServerNetworkOptions.ForceUseNtwDistributedData) Then
            optUseMySettings.Enabled = False
        End If
    End Sub

    Private Sub optUseSipServer_CheckedChanged(sender As Object, e As EventArgs) Handles optUseSipServer.CheckedChanged
        SetCtrlsEnabled(1)
    End Sub

    Private Sub optUseInternServer_CheckedChanged(sender As Object, e As EventArgs) Handles optUseInternServer.CheckedChanged
        SetCtrlsEnabled(2)
    End Sub

    Private Sub optUseDbFile_CheckedChanged(sender As Object, e As EventArgs) Handles optUseDbFile.CheckedChanged
        SetCtrlsEnabled(3)
    End Sub


    ''' <summary>
    ''' The handler does not test the new state, so it runs on either user-driven transition;
    ''' SetIsChecked on the other radio suppresses that radio's own handler and avoids a loop.
    ''' </summary>
    Private Sub optUseNetworkSettings_CheckedChanged(sender As Object, e As EventArgs) Handles optUseNetworkSettings.CheckedChanged
        optUseMySettings.SetIsChecked(False)
        SetCtrlsEnabled(999)
    End Sub

    Private Sub optUseMySettings_CheckedChanged(sender As Object, e As EventArgs) Handles optUseMySettings.CheckedChanged
        optUseNetworkSettings.SetIsChecked(False)
        InitOptions(True)
    End Sub

    ''' <summary>
    ''' Reads the option string and service list from the user options (isLcl) or the network
    ''' options. If the network options are Nothing, opt stays "" and is treated as source 1.
    ''' </summary>
    Private Sub InitOptions(isLcl As Boolean)
        Dim opt As String = ""
        Dim svc As String = ""

        If (isLcl) Then
            opt = mServerUserOptions.InternServerOption.Trim
            ' The default list contains every code GetServicesString can produce, so all three
            ' checkboxes start checked when nothing is stored.
            svc = mServerUserOptions.GetValStr("InternServerServices", "81,58,134,127,144")
        Else
            If (Not mServerNetworkOptions Is Nothing) Then
                opt = mServerNetworkOptions.InternServerOption.Trim
                svc = mServerNetworkOptions.GetValStr("InternServerServices", "81,58,134,127,144")
            End If
        End If

        InitOptionsFromString(opt, Not isLcl)
        SetServices(svc)
    End Sub

    Public Sub SaveOptions() Implements ISipOptionTabPage.SaveOptions
        ' Uploads only when a tracked control reports a change; SetCtrlsEnabled marks the selected
        ' source as changed, so any active source choice counts.
        If (optUseNetworkSettings.IsChanged) Or (optUseMySettings.IsChanged) Or optUseSipServer.IsChanged Or optUseInternServer.IsChanged Or optUseDbFile.IsChanged _
            Or txtDbFile.IsChanged Or txtIntSvrAddress.IsChanged Or chkCorpAbst.IsChanged Or chkAddFld.IsChanged Or chkDocCmt.IsChanged Then

            SaveServerOptions()
        End If
    End Sub

    Private Sub SaveServerOptions()
        ' All fields are stored, including those of inactive sources. In network mode the
        ' stored path and address are kept.
        mServerUserOptions.DownloadNetworkDistributedData = optUseNetworkSettings.Checked

        If Not optUseNetworkSettings.Checked Then
            mServerUserOptions.InternDbFilePath = txtDbFile.Text
            mServerUserOptions.InternServerAdr = txtIntSvrAddress.Text
        End If
        mServerUserOptions.InternServerServices = GetServicesString()

        ' The first flag found decides the code. Because SetCtrlsEnabled marks only the active
        ' source, the flags follow the current choice. In network mode all are cleared, so the
        ' previous code stays.
        If optUseSipServer.IsChanged Then
            mServerUserOptions.InternServerOption = "1"
        ElseIf (optUseInternServer.IsChanged) Or txtIntSvrAddress.IsChanged Then
            mServerUserOptions.InternServerOption = "2"
        ElseIf (optUseDbFile.IsChanged) Or txtDbFile.IsChanged Then
            mServerUserOptions.InternServerOption = "3"
        End If

        mServerUserOptions.Upload()
    End Sub

    ''' <summary>
    ''' Example: CorpAbst and DocCmt checked gives ",81,58,127,144", and the trim returns
    ''' "81,58,127,144"; nothing checked returns "".
    ''' </summary>
    Private Function GetServicesString() As String
        Dim str As String = ""

        If chkCorpAbst.Checked Then
            str += ",81,58"
        End If
        If chkAddFld.Checked Then
            str += ",134"
        End If
        If chkDocCmt.Checked Then
            str += ",127,144"
        End If

        Return str.Trim(",".ToCharArray)
    End Function

    ''' <summary>
    ''' Each checkbox is set from substring tests on the whole string, e.g. "81,58" checks only
    ''' CorpAbst and "" unchecks all three.
    ''' </summary>
    Private Sub SetServices(str As String)
        chkCorpAbst.SetIsChecked(str.Contains("81") And str.Contains("58"))
        chkAddFld.SetIsChecked(str.Contains("134"))
        chkDocCmt.SetIsChecked(str.Contains("127") And str.Contains("144"))

    End Sub

    ''' <summary>
    ''' The string's first character selects the source; "" or "1…" means source 1, and any other
    ''' leading character selects nothing. Text after the first two characters is a value, e.g. "2
    ''' host" puts "host" into the address box.
    ''' </summary>
    Private Sub InitOptionsFromString(strOpt As String, showChange As Boolean)
        If strOpt.Length = 0 OrElse strOpt.StartsWith("1") Then
            If showChange Then
                optUseSipServer.Checked = True
            Else
                SetCtrlsEnabled(1)
            End If
        ElseIf strOpt.StartsWith("2") Then
            If showChange Then
                optUseInternServer.Checked = True
            Else
                SetCtrlsEnabled(2)
            End If
            If strOpt.Length > 1 Then
                txtIntSvrAddress.SetText(strOpt.Substring(2).Trim)
            End If
        ElseIf strOpt.StartsWith("3") Then
            If showChange Then
                optUseDbFile.Checked = True
            Else
                SetCtrlsEnabled(3)
            End If
            If strOpt.Length > 1 Then
                txtDbFile.SetText(strOpt.Substring(2).Trim)
            End If
        End If

        ' A bare code such as "3" carries no value, so both boxes are filled from the separately
        ' stored address and path.
        If strOpt.Length = 1 Then
            txtIntSvrAddress.SetText(mServerUserOptions.InternServerAdr)
            txtDbFile.SetText(mServerUserOptions.InternDbFilePath)
        End If
    End Sub

    '1 = SipServer, 2 = Internserver 3= DbFile
    Private Sub SetCtrlsEnabled(act As Integer)
        'Verbergen
        If (act = 999) Then
            txtIntSvrAddress.Text = ""
            txtDbFile.Text = ""
            txtIntSvrAddress.Enabled = False
            txtDbFile.Enabled = False
            pnlIntSvrAddress.Enabled = False
            pnlDbFile.Enabled = False
            pnlServices.Enabled = False
            txtIntSvrAddress.SetIsChanged(False)
            txtDbFile.SetIsChanged(False)
            optUseSipServer.SetIsChecked(False)
            optUseSipServer.SetIsChanged(False)
            optUseInternServer.SetIsChecked(False)
            optUseInternServer.SetIsChanged(False)
            optUseDbFile.SetIsChecked(False)
            optUseDbFile.SetIsChanged(False)
            optUseSipServer.Enabled = False
            optUseInternServer.Enabled = False
            optUseDbFile.Enabled = False
            Exit Sub
        End If

        optUseSipServer.Enabled = True
        optUseInternServer.Enabled = True
        optUseDbFile.Enabled = True
        'Panels aktivieren
        pnlIntSvrAddress.Enabled = True
        pnlDbFile.Enabled = True
        ' Source 1 leaves the service checkboxes disabled; sources 2 and 3 enable them.
        pnlServices.Enabled = Not (act = 1)
        txtIntSvrAddress.Enabled = True
        txtDbFile.Enabled = True

        ' SetIsChecked suppresses CheckedChanged, which would otherwise call back into this method
        ' from the radio handlers.
        optUseSipServer.SetIsChecked(act = 1)
        optUseSipServer.SetIsChanged(act = 1)

        optUseInternServer.SetIsChecked(act = 2)
        optUseInternServer.SetIsChanged(act = 2)

        optUseDbFile.SetIsChecked(act = 3)
        optUseDbFile.SetIsChanged(act = 3)

        ' Only the panel of the active source stays enabled, e.g. act 3 enables just the database
        ' file panel.
        pnlIntSvrAddress.Enabled = (act = 2)
        txtIntSvrAddress.SetIsChanged(act = 2)
        pnlDbFile.Enabled = (act = 3)
        txtDbFile.SetIsChanged(act = 3)
    End Sub

    Private Sub txtDbFile_DragDrop(sender As Object, e As DragEventArgs) Handles txtDbFile.DragDrop
        Try
            ' Only the first dropped path is used; setting Text directly marks txtDbFile as
            ' changed so SaveOptions will store it.
            Dim FileList() As String = e.Data.GetData(DataFormats.FileDrop)

            If (Not FileList Is Nothing) AndAlso FileList.Length > 0 Then
                txtDbFile.Text = FileList(0)
            End If
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Private Sub txtDbFile_DragEnter(sender As Object, e As DragEventArgs) Handles txtDbFile.DragEnter
        ' Only file drops are accepted, so the DragDrop handler sees only FileDrop data.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy 'das Ablegen erlauben
        Else
            e.Effect = DragDropEffects.None 'Objekte verbieten
        End If
    End Sub

End Class
