''' <summary>
''' Tests a text settings file by writing it, saving it and reading it back, so a change reaches
''' disk only after Save and is seen through a new IniFile.Open. Each test class instance gets its
''' own temporary file path, and Dispose deletes the file if a test created it. Writing goes through
''' CreateNew, CreateValue and CreateSection(...).CreateComment. Reading goes through GetValue with
''' a default, ValStr and ValInt64, where a missing key reads as the default, as "" or as 0. A value
''' holding "=" reads back whole, and a comment is saved with a leading "#". Load of a missing file
''' returns False, while Open throws FileNotFoundException. A number loaded from the file still
''' reads as text and takes text assigned to it, and assigning to an absent key adds that key.
''' </summary>
Public Class IniFileTests
    Implements IDisposable

    Private ReadOnly meFile As String = Path.Combine(Path.GetTempPath(), "ixsalix_" & Guid.NewGuid.ToString("N") & ".ini")

    Public Sub Dispose() Implements IDisposable.Dispose
        If File.Exists(meFile) Then File.Delete(meFile)
    End Sub

    <Fact>
    Public Sub IniFile_WritesSectionsThatReadBack()
        Dim ini As IniFile = IniFile.CreateNew(meFile)
        ini.CreateValue("Server", "Host", "127.0.0.1")
        ini.CreateValue("Server", "Port", 8085)
        ini.CreateSection("Server").CreateComment("local test server")
        ini.CreateValue("Paths", "Cache", "/tmp/cache = big")
        Assert.True(ini.Save())

        Dim back As IniFile = IniFile.Open(meFile)
        Assert.Equal("127.0.0.1", back.GetValue("Server", "Host", ""))
        Assert.Equal(8085L, back.ValInt64("Server", "Port"))
        Assert.Equal("/tmp/cache = big", back.ValStr("Paths", "Cache"))
        Assert.Contains("#local test server", back.GetAllText())

        back.ValStr("Server", "Host") = "localhost"
        back.Save()
        Assert.Equal("localhost", IniFile.Open(meFile).GetValue("Server", "Host", ""))
    End Sub

    <Fact>
    Public Sub IniFile_MissingKeyGivesTheDefaultAndMissingFileFailsToLoad()
        Dim ini As IniFile = IniFile.CreateNew(meFile)
        Assert.Equal("fallback", ini.GetValue("Server", "Proxy", "fallback"))
        Assert.Equal(30L, ini.GetValue("Server", "Timeout", 30L))
        Assert.Equal("", ini.ValStr("Server", "Unknown"))
        Assert.Equal(0L, ini.ValInt64("Server", "Unknown"))

        Dim missing As String = meFile & ".missing"
        Assert.False(New IniFile().Load(missing))
        Assert.Throws(Of FileNotFoundException)(Function() IniFile.Open(missing))
    End Sub

    ''' <summary>
    ''' A number in the file loads as a number; it still reads as text, and text assigned to it, or
    ''' to a key the file lacks, is saved (as the options dialog saves the proxy into config.ini).
    ''' </summary>
    <Fact>
    Public Sub IniFile_NumbersReadAsTextAndTakeAssignedText()
        File.WriteAllText(meFile, "[Client]" & vbCrLf & "WcfPort=8731" & vbCrLf & "ProxyPort=8734" & vbCrLf)
        Dim ini As IniFile = IniFile.Open(meFile)
        Assert.Equal("8731", ini.GetValue("Client", "WcfPort", "443"))
        ini.ValStr("Client", "ProxyPort") = "3128"
        ini.ValStr("Client", "username") = "proxyuser"
        Assert.True(ini.Save())

        Dim back As IniFile = IniFile.Open(meFile)
        Assert.Equal(3128L, back.ValInt64("Client", "ProxyPort"))
        Assert.Equal("proxyuser", back.ValStr("Client", "username"))
    End Sub

End Class
