Imports System.Reflection
Imports IxsaLix.Data.XML
Imports MessageCompClient
Imports SipServerComm
Imports Xunit.Abstractions
Imports Xunit.Sdk

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The client as Start joins it, on a thread of its own that runs the windows: a data folder beside
''' the test assembly (the options' DataPath), the central server's stand-in on 127.0.0.1 with its
''' status proxy, then Start's Join (login, user server in process). The central server's answers
''' that its stand-in does not give come from DocumentServer. A watcher closes the client's message
''' dialogs, as a user would, and keeps their texts.
''' </summary>
Public Class PatentViewFixture
    Implements IDisposable

    Public ReadOnly BaseDir As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly DataDir As String = IO.Path.Combine(BaseDir, "iNavData")
    Private ReadOnly oldDataPath As Object = SetDataPath(DataDir)
    ' The central server's stand-in runs as a program of its own, as by the README.
    Private ReadOnly central As Process
    Public ReadOnly Docs As DocumentServer
    Public ReadOnly DialogTexts As New List(Of String)
    Private ui As Threading.Thread
    Private uiContext As Threading.SynchronizationContext
    Private stopWatching As Boolean = False

    Public Sub New()
        ' The data folder: the saved login (Start's Init.db), a new user database, config.ini.
        If IO.Directory.Exists(DataDir) Then IO.Directory.Delete(DataDir, True)
        IO.Directory.CreateDirectory(IO.Path.Combine(DataDir, "MsgComp"))
        IO.File.Copy(IO.Path.Combine(BaseDir, "data", "Init.db"), IO.Path.Combine(DataDir, "Init.db"))
        IO.File.WriteAllBytes(IO.Path.Combine(DataDir, "userdata.db"), New Byte() {})
        Dim tools As New MsgCompClient.Tools
        Dim configPath As String = tools.GetConfigPath()
        Dim wcfPort As Integer = FreePort()
        Dim proxyPort As Integer = FreePort()
        tools.SetIniVal("config.ini", "Client", "Hostname", "127.0.0.1", configPath)
        tools.SetIniVal("config.ini", "Client", "WcfPort", wcfPort, configPath)
        tools.SetIniVal("config.ini", "Client", "ProxyName", "127.0.0.1", configPath)
        tools.SetIniVal("config.ini", "Client", "ProxyPort", proxyPort, configPath)
        Call New MsgCompClient.MySettings().ClearSettings()
        MsgCompClient.Session.snStr = ""
        ' the stand-in's documents file: result set 55 with a member of family 303 (2019) and of 302 (2020)
        Dim docsFile As String = IO.Path.Combine(DataDir, "documents.xml")
        IO.File.WriteAllText(docsFile, "<RN><Family TabVersion='1'><row><docId>104</docId><memId>204</memId><famId>303</famId><pubDat>20190502</pubDat></row>" &
            "<row><docId>103</docId><memId>203</memId><famId>302</famId><pubDat>20200203</pubDat></row></Family>" &
            "<ResultSet TabVersion='1'><row><svrTabId>55</svrTabId><memId>204</memId></row><row><svrTabId>55</svrTabId><memId>203</memId></row></ResultSet></RN>")
        tools.SetIniVal("config.ini", "Client", "Port", 0, configPath)
        tools.SetIniVal("config.ini", "NetworkOptions", "DocumentsFile", "../documents.xml", configPath)
        central = Process.Start(New ProcessStartInfo("mono", """" & IO.Path.Combine(BaseDir, "CentralServer.exe") & """ """ & IO.Path.Combine(DataDir, "MsgComp", "config.ini") & """") With {.UseShellExecute = False})
        Dim until As Date = Date.Now.AddSeconds(30)
        While Date.Now < until
            Try
                Using c As New Net.Sockets.TcpClient("127.0.0.1", wcfPort)
                End Using
                Exit While
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(200)
            End Try
        End While

        Dim ready As New Threading.ManualResetEvent(False)
        ui = New Threading.Thread(Sub()
                                      ' The client's WCF calls run on this thread; under Mono their reply is now and then handed on
                                      ' through the thread's SynchronizationContext, and WinForms' one would queue it to the blocked
                                      ' thread till the send timeout (five minutes). So the context is kept for OnUi, not installed.
                                      WindowsFormsSynchronizationContext.AutoInstall = False
                                      uiContext = New WindowsFormsSynchronizationContext()
                                      ready.Set()
                                      Application.Run()
                                  End Sub)
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        ready.WaitOne()
        OnUi(Sub() Start.Program.Join())

        Dim user As New IxsaLix.Types.User(CentralServer.Procedures.UserId("tester"), "tester")
        Docs = New DocumentServer(New SipUserServer.Itf(IO.Path.Combine(DataDir, "userdata.db"), user))
        SimpleInterface.SetInternServerObject(Docs)
        SimpleInterface.SetInternServerServices(New Integer() {81, 58, 134, 127, 144, ServerObject.Type.C_DATADOWNLOAD, ServerObject.Type.SBOSetMemberStats})
        ' The first request makes the user database, with the user that the central server's network
        ' info puts there; then what its family replies put there (its stand-in has no documents
        ' file here): the patent family of document 101.
        Docs.ExecuteProcess(127, ServerDocComment.GetCmtStatListXML(user.Id))
        Dim db As New IxsaLix.Data.Database.Connector
        db.UseOpenedConnections = False
        db.Connect(IO.Path.Combine(DataDir, "userdata.db"))
        Dim rs As IxsaLix.Data.Database.RecordSet = db.GetRecordSet("select docid, memid, famid, cc, docno, kd from InPatInfo")
        rs.AddNew()
        rs.Value("docid") = 101
        rs.Value("memid") = 201
        rs.Value("famid") = 301
        rs.Value("cc") = "EP"
        rs.Value("docno") = "1000001"
        rs.Value("kd") = "A1"
        rs.Close()
        db.Close()

        Dim watcher As New Threading.Thread(AddressOf CloseDialogs)
        watcher.IsBackground = True
        watcher.Start()
    End Sub

    ''' <summary>
    ''' Runs the action on the windows' thread and waits for it.
    ''' </summary>
    Public Sub OnUi(ByVal action As Action)
        Dim err As Exception = Nothing
        uiContext.Send(Sub(s)
                           Try
                               action()
                           Catch ex As Exception
                               err = ex
                           End Try
                       End Sub, Nothing)
        If err IsNot Nothing Then Throw New TargetInvocationException(err)
    End Sub

    ''' <summary>
    ''' Asks the condition on the windows' thread until it holds, at most 30 seconds.
    ''' </summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim until As Date = Date.Now.AddSeconds(30)
        While Date.Now < until
            Dim ok As Boolean = False
            OnUi(Sub() ok = condition())
            If ok Then Return True
            Threading.Thread.Sleep(100)
        End While
        Return False
    End Function

    Private Sub CloseDialogs()
        While Not stopWatching
            Try
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                    If TypeOf f Is IxsaLix.Forms.DialogBox AndAlso f.Visible Then
                        Dim dlg As Form = f
                        SyncLock DialogTexts
                            DialogTexts.Add(AllText(dlg))
                        End SyncLock
                        dlg.BeginInvoke(New MethodInvoker(Sub() dlg.Close()))
                    End If
                Next
            Catch ex As Exception
            End Try
            Threading.Thread.Sleep(200)
        End While
    End Sub

    Private Shared Function AllText(ByVal c As Control) As String
        Return c.Text & " " & String.Join(" ", c.Controls.Cast(Of Control).Select(Function(child) AllText(child)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        stopWatching = True
        central.Kill()
        SetDataPath(oldDataPath)
    End Sub

End Class

''' <summary>
''' The central server's answers that its stand-in does not give: the data of document 101 (title,
''' abstract, dates) to the document download, and the member marks it is sent, which it keeps. The
''' rest goes to the user server in process. With FailComment it refuses new document comments as
''' the user server does without permission.
''' </summary>
Public Class DocumentServer
    Implements IMessageComp

    Public ReadOnly Marks As New List(Of String)
    Public DocumentRequests As Integer = 0
    Public FailComment As Boolean = False
    Private ReadOnly userServer As IMessageComp

    Public Sub New(ByVal inUserServer As IMessageComp)
        userServer = inUserServer
    End Sub

    Public Property UserId As Integer Implements IMessageComp.UserId

    Public Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse Implements IMessageComp.ExecuteProcess
        If procNo = ServerObject.Type.C_DATADOWNLOAD Then
            Threading.Interlocked.Increment(DocumentRequests)
            Return New MessageCompResponse With {.ReturnStr = DocumentXml()}
        ElseIf procNo = ServerObject.Type.SBOSetMemberStats Then
            SyncLock Marks
                Marks.Add(inXML)
            End SyncLock
            Return New MessageCompResponse With {.ReturnStr = New Manager().Source}
        End If
        Dim req As New Manager(inXML)
        If FailComment AndAlso procNo = ServerObject.Type.InDocComment AndAlso req.SetTable("info") AndAlso req.ValNum("action") = 6 Then
            Return New MessageCompResponse With {.ReturnStr = "<search sipversion = '1'><info><row><success>false</success><cmtid>-1</cmtid></row></info></search>"}
        End If
        Return userServer.ExecuteProcess(procNo, inXML)
    End Function

    Private Shared Function DocumentXml() As String
        Dim x As New Manager
        x.AddTable("Title")
        x.AddField("docId")
        x.AddField("title")
        x.AddField("orgLg")
        x.AddNew()
        x.ValNum("docId") = 101
        x.ValStr("title") = "Rotor blade"
        x.ValStr("orgLg") = "EN"
        x.AddTable("Abstract")
        x.AddField("docId")
        x.AddField("abst")
        x.AddField("orgLg")
        x.AddNew()
        x.ValNum("docId") = 101
        x.ValStr("abst") = "A blade for the rotor of a wind turbine."
        x.ValStr("orgLg") = "EN"
        x.AddTable("Biblio")
        x.AddField("docId")
        x.AddField("pubDat")
        x.AddField("filed")
        x.AddField("rs")
        x.AddNew()
        x.ValNum("docId") = 101
        x.ValDate("pubDat") = New Date(2021, 3, 4)
        x.ValDate("filed") = New Date(2020, 1, 2)
        x.ValNum("rs") = LSType.Granted
        Return x.Source
    End Function

End Class

<CollectionDefinition("PatentView")>
Public Class PatentViewCollection
    Implements ICollectionFixture(Of PatentViewFixture)
End Class

''' <summary>
''' Runs the tests in the order of their names: the view is one window that each test goes on with.
''' </summary>
Public Class ByNameOrderer
    Implements ITestCaseOrderer

    Public Function OrderTestCases(Of TTestCase As ITestCase)(testCases As IEnumerable(Of TTestCase)) As IEnumerable(Of TTestCase) Implements ITestCaseOrderer.OrderTestCases
        Return testCases.OrderBy(Function(t) t.TestMethod.Method.Name)
    End Function

End Class
