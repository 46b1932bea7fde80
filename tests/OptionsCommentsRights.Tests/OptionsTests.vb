Imports IxsaLix.Data.XML
Imports SipServerComm

''' <summary>
''' The options dialog (021) in a portable run: the language and the proxy are changed, the proxy
''' is tested through a proxy on this machine, and OK saves them (Options.db, config.ini) with the
''' user's server options.
''' </summary>
Public Class OptionsTests

    ''' <summary>Server options as the server lists them: name, type (1 bool, 4 string), value.</summary>
    Private Shared Function OptionListXml(ByVal ParamArray opts As String()()) As String
        Dim x As New Manager
        x.AddTable("optionList") : x.AddField("name") : x.AddField("type") : x.AddField("value")
        For Each o As String() In opts
            x.AddNew() : x.ValStr("name") = o(0) : x.ValStr("type") = o(1) : x.ValStr("value") = o(2)
        Next
        Return x.Source
    End Function

    Private Shared Function Find(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' Opens the dialog as the client does after its login, with the German language and no proxy
    ''' stored; the user works in it through act, then answers the restart question with No.
    ''' </summary>
    Private Shared Function ShowOptions(ByVal act As Action(Of Form), ByRef svr As InternServer, ByRef restartAsked As Boolean) As DialogResult
        INavOptions.ExtendedInterface.Default.Language = "DE"
        IO.File.WriteAllText(InternServer.ConfigFile, "[Client]" & vbCrLf & "Hostname=127.0.0.1" & vbCrLf & "ProxyName=" & vbCrLf & "ProxyPort=" & vbCrLf & "username=" & vbCrLf & "password=" & vbCrLf)
        svr = InternServer.Register(
            Function(procNo, req) If(procNo = ServerObject.Type.SBONetworkOptions, OptionListXml({"ForceUseNtwDistributedData", "1", "0"}), ""),
            CInt(ServerObject.Type.SBOUserOptions), CInt(ServerObject.Type.SBONetworkOptions))
        ' what the login stores of the user's server options
        ServerUserOptions.CreateOptions(7, OptionListXml({"InternServerOption", "4", "1"}, {"InternServerServices", "4", "81,58"}))

        Dim asked As Boolean = False
        Dim done As Boolean = False
        Dim user As Timer = InternServer.Answering(Of InavOptionsUi.FormOptions)(
            Sub(f)
                If done Then Return
                done = True
                act(f)
                If f.Visible Then f.Close()
            End Sub)
        Dim restart As Timer = InternServer.Answering(Of IxsaLix.Forms.DialogBox)(
            Sub(f)
                asked = True
                f.Close()
            End Sub)
        Dim frm As New InavOptionsUi.FormOptions With {.IsPortable = True, .ServerNetworkOptions = New ServerNetworkOptions(7)}
        Try
            ShowOptions = frm.ShowDialog(Nothing)
        Finally
            user.Stop()
            restart.Stop()
        End Try
        restartAsked = asked
    End Function

    <Fact>
    Public Sub LanguageAndProxyAreChangedAndSaved()
        Dim proxy As New TestHttpProxy
        Dim port As Integer = proxy.Port
        Dim status As String = ""
        Dim svr As InternServer = Nothing, restartAsked As Boolean
        Try
            Dim res As DialogResult = ShowOptions(
                Sub(f)
                    CType(Find(f, "optLngEnglish"), RadioButton).Checked = True
                    Find(f, "txtProxyAdr").Text = "127.0.0.1"
                    Find(f, "txtProxyPort").Text = port.ToString()
                    InternServer.ClickControl(Find(f, "btnTestPrxy"))
                    status = Find(f, "lblStat").Text
                    InternServer.ClickControl(Find(f, "btnOK"))
                End Sub, svr, restartAsked)

            Assert.Equal(DialogResult.OK, res)
            Assert.StartsWith("successful", status)
            Assert.Equal("EN", INavOptions.ExtendedInterface.Default.Language)
            Dim saved As MessageCompClient.ProxyConfig = INavOptions.ProxyConfig.GetProxyOptions()
            Assert.Equal("127.0.0.1", saved.Adress)
            Assert.Equal(port, saved.Port)
            ' a new language asks for a restart
            Assert.True(restartAsked)
            ' the user's server options are uploaded with the chosen data source (1, the server)
            Dim upload As New Manager(svr.Requests.Last())
            upload.SetTable("info")
            Assert.Equal(15, upload.ValNum("action"))
            Assert.Contains("internserveroption", svr.Requests.Last())
        Finally
            proxy.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' A proxy that cannot be reached: the test reports it, OK stays disabled and nothing is saved.
    ''' </summary>
    <Fact>
    Public Sub FailedProxyTestSavesNothing()
        Dim port As Integer = FreePort()
        Dim status As String = "", okEnabled As Boolean = True
        Dim svr As InternServer = Nothing, restartAsked As Boolean

        Dim res As DialogResult = ShowOptions(
            Sub(f)
                Find(f, "txtProxyAdr").Text = "127.0.0.1"
                Find(f, "txtProxyPort").Text = port.ToString()
                InternServer.ClickControl(Find(f, "btnTestPrxy"))
                status = Find(f, "lblStat").Text
                okEnabled = Find(f, "btnOK").Enabled
            End Sub, svr, restartAsked)

        Assert.Equal(DialogResult.None, res)
        Assert.Equal("Cannot connect to server. Check your settings.", status)
        Assert.False(okEnabled)
        Assert.Equal("", INavOptions.ProxyConfig.GetProxyOptions().Adress)
        Assert.Equal("DE", INavOptions.ExtendedInterface.Default.Language)
        Assert.False(restartAsked)
    End Sub

End Class
