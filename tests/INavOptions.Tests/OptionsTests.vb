Imports INavOptions

' The options and the language database share one process-wide cache, so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The options database that ships with 020 (Options.db beside the program, found through Paths.ini).
''' </summary>
Public Class OptionsTests

    <Fact>
    Public Sub OptionsAreWrittenAndReadThroughBothInterfaces()
        ExtendedInterface.Default.KeyWords_ScoreTitle = 7
        SimpleInterface.Default.OptionBool("KW_ShowCount") = True
        ExtendedInterface.Default.StopWordFileProject = "stop's.txt"

        Assert.Equal(7, SimpleInterface.Default.OptionInt("KW_ScoreTitle"))
        Assert.True(ExtendedInterface.Default.KeyWords_ShowCount)

        ' A new interface on the same file (as 005 opens its config.db) reads what was stored.
        Dim onFile As New SimpleInterface(ExtendedInterface.Default.OptionsDbPath, "", OptionList.DatabaseType.SQLite3)
        Assert.Equal("stop's.txt", onFile.OptionText("StopWordFileProject"))
        Assert.Equal(7, onFile.OptionNum("KW_ScoreTitle"))
    End Sub

    <Fact>
    Public Sub MissingOptionReadsEmptyAndMissingDatabaseThrows()
        Assert.Equal("", SimpleInterface.Default.OptionText("no such option"))
        Assert.Equal(0, SimpleInterface.Default.OptionNum("no such option"))
        Assert.False(SimpleInterface.Default.OptionBool("no such option"))

        Assert.Throws(Of IO.FileNotFoundException)(Function() New SimpleInterface("no-such.db", "", OptionList.DatabaseType.SQLite3))
    End Sub

    <Fact>
    Public Sub ProxyConfigIsSavedAndReadBackInConfigIni()
        ' A portable run keeps config.ini in the program folder.
        LicenceInfo.LicenceInfo.IsPortable = True
        Dim configFile As String = Windows.Forms.Application.StartupPath & "\config.ini"
        Dim proxy As New MessageCompClient.ProxyConfig()
        proxy.Adress = "127.0.0.1"
        proxy.Port = 3128
        proxy.UserName = "proxyuser"
        proxy.Password = "secret"
        Try
            ' Without config.ini nothing is written.
            IO.File.Delete(configFile)
            Assert.Throws(Of Exception)(Sub() ProxyConfig.SaveProxyConfig(proxy))

            ' The proxy lines as the message client writes them into a new config.ini.
            IO.File.WriteAllText(configFile, "[Client]" & vbCrLf & "ProxyName=" & vbCrLf & "ProxyPort=" & vbCrLf & "username=" & vbCrLf & "password=" & vbCrLf)
            ProxyConfig.SaveProxyConfig(proxy)
            Dim readBack = ProxyConfig.GetProxyOptions()

            Assert.Equal("127.0.0.1", readBack.Adress)
            Assert.Equal(3128, readBack.Port)
            Assert.True(readBack.UseProxy)
            ' The credentials are stored encrypted, never as plain text.
            Dim stored As String = IO.File.ReadAllText(configFile)
            Assert.DoesNotContain("proxyuser", stored)
            Assert.DoesNotContain("secret", stored)
        Finally
            IO.File.Delete(configFile)
        End Try
    End Sub

End Class
