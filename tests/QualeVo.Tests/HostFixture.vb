Imports IxsaLix.Data.XML
Imports SIP.ImageServerInterface

''' <summary>
''' Plays the host of the COM server: a thread with a message loop on which ComInterface is created
''' through CreateObject and called, the image server's stand-in on 127.0.0.1 (a free port), and the
''' network options (UseNewImageServer, PatDownloadURL) answered to SipServerComm's intern server
''' object. The file cache is a new folder.
''' </summary>
Public Class HostFixture
    Implements IDisposable

    ''' <summary>
    ''' Base address of the local download server, built from the loopback port found in the
    ''' constructor. OptionList hands it to SipServerComm as PatDownloadURL.
    ''' </summary>
    Public ReadOnly Url As String
    Public Server As PatDownloadServer
    Public ReadOnly CacheFolder As String
    Public Com As QualeVo.ComInterface
    ''' <summary>
    ''' Notes written by the COM event handlers, such as "doc EP1000001A1 7". Note and EventCount
    ''' lock the list because tests poll it through WaitFor while the handlers add to it.
    ''' </summary>
    Public ReadOnly Events As New List(Of String)

    Private meHostForm As Form
    Private meHostThread As Threading.Thread

    Public Sub New()
        ' Port 0 lets the operating system pick a free loopback port. The listener is stopped
        ' again so that the download server can bind that port under the same Url.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Url = "http://127.0.0.1:" & CType(l.LocalEndpoint, Net.IPEndPoint).Port & "/PatDownload"
        l.Stop()
        StartServer()

        ' Both option request types get the same answer from OptionList.
        InternServer.Register(Function(p, req) OptionList(), SipServerComm.ServerObject.Type.SBOUserOptions, SipServerComm.ServerObject.Type.SBONetworkOptions)

        CacheFolder = IO.Path.Combine(IO.Path.GetTempPath(), "qualevo_cache_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(CacheFolder)

        Dim ready As New Threading.ManualResetEvent(False)
        ' The form is created and its Handle read on the new thread before ready is set. This lets
        ' the constructor's first Invoke find a window handle, and Application.Run supplies the
        ' message loop that Invoke needs.
        meHostThread = New Threading.Thread(Sub()
                                                meHostForm = New Form
                                                Dim h As IntPtr = meHostForm.Handle
                                                ready.Set()
                                                Application.Run()
                                            End Sub)
        meHostThread.IsBackground = True
        meHostThread.Start()
        ready.WaitOne()

        ' ComInterface is created and configured on the host thread, and setFolders must return
        ' zero or more before any test uses the cache.
        Host(Sub()
                 Com = CType(CreateObject("QualeVo.ComInterface"), QualeVo.ComInterface)
                 AddHandler Com.DocStatusChanged, Sub(cc, docNo, kd, status, ByRef ret) Note("doc " & cc & docNo & kd & " " & status)
                 AddHandler Com.PageLoaded, Sub(cc, docNo, kd, data, pgNo, pgCnt, bib, dsc, clm, fig, rep) Note("page " & cc & docNo & kd & " " & pgNo & "/" & pgCnt)
                 Com.SetUserId(1)
                 Com.setFlags(QualeVo.ComInterface.eFlags.OM_PUBLIC)
                 Assert.True(Com.setFolders("FILEBASED_TIF", CacheFolder) >= 0)
             End Sub)
    End Sub

    Public Sub StartServer()
        ' Tests call this again after stopping the server, so every document is registered afresh
        ' on each start.
        Server = PatDownloadServer.Start(Url)
        ' pages; report, bibliography, abstract, claims, description, figures
        Server.AddDocument("EP", "1000001", "A1", 3, 0, 1, 0, 2, 3, 0)
        Server.AddDocument("EP", "1000002", "B1", 2, 0, 1, 0, 2, 0, 0)
        Server.AddDocument("EP", "1000003", "A1", 4, 4, 1, 0, 2, 2, 3)
        Server.AddDocument("EP", "1000004", "A1", 2, 0, 1, 0, 0, 2, 0)
        ' Twelve DE documents, 2000001 to 2000012, each with eight pages.
        For i As Integer = 1 To 12
            Server.AddDocument("DE", (2000000 + i).ToString, "A1", 8, 0, 1, 0, 2, 3, 5)
        Next
    End Sub

    ''' <summary>Runs a call on the host's thread, as the host calls the COM server.</summary>
    Public Sub Host(ByVal a As Action)
        ' Control.Invoke blocks until the action has run on the host thread and rethrows its
        ' exception to the caller.
        meHostForm.Invoke(a)
    End Sub

    Public Function Host(Of T)(ByVal f As Func(Of T)) As T
        Return CType(meHostForm.Invoke(f), T)
    End Function

    Private Sub Note(ByVal s As String)
        SyncLock Events
            Events.Add(s)
        End SyncLock
    End Sub

    Public Function EventCount(ByVal s As String) As Integer
        SyncLock Events
            Return Events.FindAll(Function(e) e = s).Count
        End SyncLock
    End Function

    ''' <summary>
    ''' Polls every 50 ms until cond holds or the time is up. The final call means a condition met
    ''' at the deadline still counts; with 10 seconds that is about 200 checks.
    ''' </summary>
    Public Shared Function WaitFor(ByVal cond As Func(Of Boolean), Optional ByVal seconds As Integer = 60) As Boolean
        Dim timeout As Date = Now.AddSeconds(seconds)
        While Not cond() AndAlso Now < timeout
            Threading.Thread.Sleep(50)
        End While
        Return cond()
    End Function

    ''' <summary>The document list as the host writes it (table Docs).</summary>
    Public Shared Function DocList(ByVal ParamArray docs() As String) As String
        ' Each entry is split on spaces into cc, docno and kd, so "EP 1000001 A1" becomes one row;
        ' events is set to "true" and method and pgrequests stay empty.
        Dim x As New QualeVo.Common.myXml
        x.AddTable("Docs")
        For Each n As String In New String() {"cc", "docno", "kd", "method", "pgrequests", "events"}
            x.AddAttribute(n)
        Next
        For Each d As String In docs
            Dim p() As String = d.Split(" "c)
            x.AddNew()
            x.SetValue("cc", p(0))
            x.SetValue("docno", p(1))
            x.SetValue("kd", p(2))
            x.SetValue("events", "true")
        Next
        Return x.GetSource()
    End Function

    ''' <summary>The option requests of SipServerComm (user and network options).</summary>
    Private Function OptionList() As String
        ' The answer is one optionList table with two rows.
        Dim res As New Manager()
        res.AddTable("optionList")
        res.AddField("name")
        res.AddField("type")
        res.AddField("value")
        res.AddNew()
        res.ValStr("name") = "UseNewImageServer"
        res.ValNum("type") = 1
        res.ValStr("value") = "True"
        res.AddNew()
        res.ValStr("name") = "PatDownloadURL"
        res.ValNum("type") = 4
        res.ValStr("value") = Url
        Return res.Source
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The COM server exits while the host thread still runs; ending its loop comes next, and
        ' the cache folder goes last, recursively.
        Host(Sub() Com.exitNow(True))
        Server.Stop()
        meHostForm.Invoke(Sub() Application.ExitThread())
        IO.Directory.Delete(CacheFolder, True)
    End Sub
End Class
