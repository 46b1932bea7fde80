Imports System.ServiceModel
Imports IxsaLix.Data.Database
Imports Xunit.Abstractions
Imports Xunit.Sdk

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the central server's stand-in and then the user server as its service wrapper does
''' (ServiceItf.Start), both on free ports of 127.0.0.1. The user server reads config.ini and
''' config.db beside the test assembly; config.db names a new user database there. A client "tester"
''' logs in to the central server, and a WCF channel on the user server's contract stands ready.
''' </summary>
Public Class UserServerFixture
    Implements IDisposable

    Public ReadOnly BaseDir As String = AppDomain.CurrentDomain.BaseDirectory
    ' The client's data folder (registry value DataPath, read through INavOptions.Interface): a
    ' folder beside the test assembly, whose MsgComp\config.ini names the central server.
    Private ReadOnly oldDataPath As Object = SetDataPath(IO.Path.Combine(BaseDir, "iNavData"))
    Public ReadOnly Port As Integer = FreePort()
    Public ReadOnly UserDbPath As String = IO.Path.Combine(BaseDir, "userdata.db")
    Public ReadOnly Service As New SipUserServer.ServiceItf
    Public ReadOnly Central As CentralServer.Server
    Public ReadOnly User As IxsaLix.Types.User
    Public ReadOnly ServerPubKey As String
    Public ReadOnly PubKeyClient As String = ""
    Public ReadOnly PvtKeyClient As String = ""
    Public ReadOnly Channel As SipUserServer.IServerInterface

    Public Sub New()
        ' The client's config.ini names the central server.
        Dim tools As New MsgCompClient.Tools
        Dim clientIni As String = tools.GetConfigPath()
        Dim wcfPort As Integer = FreePort()
        IO.Directory.CreateDirectory(IO.Path.Combine(BaseDir, "iNavData", "MsgComp"))
        If IO.File.Exists(clientIni) Then IO.File.Delete(clientIni)
        tools.SetIniVal("config.ini", "Client", "Hostname", "127.0.0.1", clientIni)
        tools.SetIniVal("config.ini", "Client", "WcfPort", wcfPort, clientIni)
        ' The client's first call checks its status file on the web through the proxy; the central
        ' server's stand-in is that proxy and answers "msg:" (no server message), so no call leaves
        ' the machine.
        Dim proxyPort As Integer = FreePort()
        tools.SetIniVal("config.ini", "Client", "ProxyName", "127.0.0.1", clientIni)
        tools.SetIniVal("config.ini", "Client", "ProxyPort", proxyPort, clientIni)
        Call New MsgCompClient.MySettings().ClearSettings()
        MsgCompClient.Session.snStr = ""
        Central = CentralServer.Server.Start("127.0.0.1", wcfPort, 0, "127.0.0.1", proxyPort)

        ' The user server's own settings: its port, and its database beside it.
        ' The server reads BaseDirectory & "config.ini"; the test host gives BaseDirectory without
        ' its closing separator, so the file is written under that same name.
        IO.File.WriteAllText(AppDomain.CurrentDomain.BaseDirectory & "config.ini", "[UserData]" & vbCrLf & "treeid = 4" & vbCrLf & "[Server]" & vbCrLf & "Port = " & Port & vbCrLf)
        IO.File.WriteAllBytes(UserDbPath, New Byte() {})
        Dim options As New INavOptions.SimpleInterface(IO.Path.Combine(BaseDir, "config.db"), "", INavOptions.OptionList.DatabaseType.SQLite3)
        options.OptionText("dbUsrData") = UserDbPath

        Service.Start()

        User = SipServerComm.ServerLogin.GetUserInfo("tester", "secret", 1)
        ServerPubKey = ReadValue(UserDbPath, "select pubKey from Keys")
        Call New MsgCompClient.Cryption().CrteKeyPair(PubKeyClient, PvtKeyClient)
        Channel = New ChannelFactory(Of SipUserServer.IServerInterface)(IxsaLix.WCF.Tools.GetHTTPBinding(),
            New EndpointAddress("http://127.0.0.1:" & Port & "/MsgCompWCFSvc")).CreateChannel()
        ' The first request refreshes the network info, which starts the patent info anew.
        Send(127, "<SipRoot SipVersion='1'><info TabVersion='1'><Row><action>5</action><usrid>" & User.Id & "</usrid></Row></info></SipRoot>", "")
        SeedNetwork(UserDbPath)
    End Sub

    ''' <summary>
    ''' Packs and encrypts the request and the client's key to the server's key, as the client
    ''' does, sends it with the tester's session (or the one given), and unpacks the answer with
    ''' the client's key.
    ''' </summary>
    Public Function Send(ByVal procNo As Long, ByVal xml As String, ByRef answer As String, Optional ByVal sessnStr As String = Nothing, Optional ByVal channel As SipUserServer.IServerInterface = Nothing) As Integer
        Dim crypt As New MsgCompClient.Cryption, tools As New MsgCompClient.Tools
        Dim xmlStr As String = crypt.EncryptByKey(tools.ComprssStrng(xml), ServerPubKey)
        Dim pubKey As String = crypt.EncryptByKey(tools.ComprssStrng(PubKeyClient), ServerPubKey)
        Dim retCode As Long = 0
        Dim ret As Integer = If(channel, Me.Channel).SyncEncRequestUserServer("", xmlStr, procNo, retCode, pubKey, If(sessnStr, MsgCompClient.Session.snStr))
        answer = If(ret > 0, tools.DecomprssStrng(crypt.DecryptByKey(xmlStr, PvtKeyClient)), xmlStr)
        Return ret
    End Function

    ''' <summary>
    ''' The tester, whom the central server's network info puts into network 4, made its super
    ''' admin, and what the family replies put into a user database (its stand-in has no documents
    ''' file here): two patent families.
    ''' </summary>
    Public Sub SeedNetwork(ByVal dbPath As String)
        Dim db As New Connector
        db.UseOpenedConnections = False
        db.Connect(dbPath)
        db.Execute("update InUsrTree set issuperadmin = 1 where treeid = 4 and usrid = " & User.Id)
        AddRows(db, "InPatInfo", "docid, memid, famid, cc, docno, kd",
                {101, 201, 301, "EP", "1000001", "A1"}, {102, 202, 301, "US", "2000002", "B2"}, {103, 203, 302, "DE", "3000003", "A1"})
        db.Close()
    End Sub

    Public Shared Sub AddRows(ByVal db As Connector, ByVal table As String, ByVal fields As String, ByVal ParamArray rows()() As Object)
        Dim names() As String = fields.Split(","c)
        Dim rs As RecordSet = db.GetRecordSet("select " & fields & " from " & table)
        For Each row() As Object In rows
            rs.AddNew()
            For i As Integer = 0 To names.Length - 1
                rs.Value(names(i).Trim) = row(i)
            Next
        Next
        rs.Close()
    End Sub

    Public Shared Function ReadValue(ByVal dbPath As String, ByVal sql As String) As String
        Dim db As New Connector
        db.UseOpenedConnections = False
        db.Connect(dbPath)
        Dim rs As RecordSet = db.GetRecordSet(sql)
        ReadValue = If(rs.ReadNext, rs.ValStr(rs.Columns(0).ColumnName), "")
        db.Close()
    End Function

    Public Function LogText() As String
        Return IO.File.ReadAllText(IO.Path.Combine(BaseDir, "SipUserServer.log"))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Service.Close()
        Central.Stop()
        SetDataPath(oldDataPath)
    End Sub

End Class

<CollectionDefinition("UserServer")>
Public Class UserServerCollection
    Implements ICollectionFixture(Of UserServerFixture)
End Class

''' <summary>
''' Runs a class's tests in the order of their names: the network info refresh empties the
''' families, and the service is stopped last.
''' </summary>
Public Class ByNameOrderer
    Implements ITestCaseOrderer

    Public Function OrderTestCases(Of TTestCase As ITestCase)(testCases As IEnumerable(Of TTestCase)) As IEnumerable(Of TTestCase) Implements ITestCaseOrderer.OrderTestCases
        Return testCases.OrderBy(Function(t) t.TestMethod.Method.Name)
    End Function

End Class
