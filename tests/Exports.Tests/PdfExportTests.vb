Imports SipServerComm
Imports SIP.ImageServerInterface

''' <summary>
''' The PDF batch export (022): one PDF a document, from the image server (its stand-in on
''' 127.0.0.1, reached through the PatDownloadURL option), into the folder the user picks.
''' </summary>
Public Class PdfExportTests

    Private Shared ReadOnly Url As String = "http://127.0.0.1:18476/PatDownload"

    ''' <summary>
    ''' Mono's WCF leaves a transaction on a thread that opens a host, and SQLite connections opened
    ''' on that thread later fail; so the host is started and stopped on a thread of its own.
    ''' </summary>
    Private Shared Function OnOwnThread(Of T)(ByVal f As Func(Of T)) As T
        Dim res As T = Nothing
        Dim th As New Threading.Thread(Sub() res = f())
        th.Start()
        th.Join()
        Return res
    End Function

    ''' <summary>The text of a message box shown by MsgBox (Mono's own message box form).</summary>
    Private Shared Function MessageText(ByVal f As Form) As String
        Return CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(f))
    End Function

    ''' <summary>
    ''' A document the image server lacks is named as failed; the others are written as
    ''' "CC DocNo KD.pdf". The list ends with an empty entry, as the client's member arrays do.
    ''' </summary>
    <Fact>
    Public Sub PdfsAreWrittenToThePickedFolderAndFailuresNamed()
        Dim server As PatDownloadServer = OnOwnThread(Function() PatDownloadServer.Start(Url))
        Try
            server.AddDocument("EP", "1000001", "A1", 5, 0, 1, 0, 2, 3, 4)
            SipImageDownload.ServerOptions.SetImageServerAddress(Url)
            Call New INavOptions.TempDirectory().CreateDirectory()
            Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "exports_pdf")
            If IO.Directory.Exists(dir) Then IO.Directory.Delete(dir, True)
            IO.Directory.CreateDirectory(dir)
            Dim pats() As SipPatentMember = {New SipPatentMember(101, 501, "EP", "1000001", "A1"), New SipPatentMember(102, 502, "EP", "9999999", "A1"), Nothing}

            Dim shownText As String = Nothing
            Dim folder As Timer = FileDialogs.ChoosingFolder(dir)
            Dim msg As Timer = InternServer.Answering(Function(f) f.GetType().Name = "MessageBoxForm",
                                                      Sub(f)
                                                          shownText = MessageText(f)
                                                          f.Close()
                                                      End Sub)
            Try
                Call New InExport.PdfExportStarter().TH_Export(New Object() {pats, 7L})
            Finally
                folder.Stop()
                msg.Stop()
            End Try

            Assert.Equal({"EP 1000001 A1.pdf"}, IO.Directory.GetFiles(dir).Select(Function(p) IO.Path.GetFileName(p)).ToArray())
            Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(IO.File.ReadAllBytes(IO.Path.Combine(dir, "EP 1000001 A1.pdf")), 0, 4))
            Assert.Contains("EP 9999999 A1", shownText)
        Finally
            OnOwnThread(Function()
                            server.Stop()
                            Return True
                        End Function)
        End Try
    End Sub

End Class
