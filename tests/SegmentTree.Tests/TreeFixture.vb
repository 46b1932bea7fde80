Imports System.IO
Imports SipServerComm

''' <summary>
''' What the client's start sets up before it opens the tree window: the client's data folder with
''' its config.ini (registry value DataPath), the portable segment file that the options name
''' (InavPortableDbPath) and the segment server (see SegmentServer). The tree window of each test
''' is opened through one Itf, as the client holds one.
''' </summary>
Public Class TreeFixture
    Implements IDisposable

    Public ReadOnly DataDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "iNavData")
    Public ReadOnly PortableDb As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "portable.db")
    Public ReadOnly Server As New SegmentServer
    Public ReadOnly User As New IxsaLix.Types.User(1, "tester")
    Public ReadOnly Searches As New SearchArea
    Public ReadOnly Itf As SipServerTree.Itf
    Private ReadOnly oldDataPath As Object

    ''' <summary>
    ''' The search area of the client: the details window opens a segment's search in it.
    ''' </summary>
    Public Class SearchArea
        Public Shown As New List(Of IxsaLix.Types.Search.Object)
        Public Sub ShowSearch(ByVal srch As IxsaLix.Types.Search.Object)
            Shown.Add(srch)
        End Sub
    End Class

    Public Sub New()
        oldDataPath = SetDataPath(DataDir)
        Directory.CreateDirectory(Path.Combine(DataDir, "MsgComp"))
        File.WriteAllText(Path.Combine(DataDir, "MsgComp", "config.ini"), "[Client]" & vbCrLf & "Hostname=127.0.0.1" & vbCrLf)
        CreatePortableDb(PortableDb)
        INavOptions.ExtendedInterface.Default.InavPortableDbPath = PortableDb
        Server.Register()
        User.License = 1024
        Itf = New SipServerTree.Itf(User, New ServerUserOptions(User.Id), Searches)
    End Sub

    ''' <summary>
    ''' A portable segment file: the local main segment 50 (under 10) with one child, one family in
    ''' the child, and the id sequence.
    ''' </summary>
    Public Shared Sub CreatePortableDb(ByVal dbPath As String)
        If File.Exists(dbPath) Then File.Delete(dbPath)
        Dim db As New IxsaLix.Data.Database.Connector
        db.CreateDb(dbPath)
        For Each sql As String In New String() {
                "create table SgtTerm (id number, txt text, type number, dsc text, cmt text)",
                "create table SgtHry (parId number, id number)",
                "create table FamSgt (famId number, memId number, sgtId number, delFlag number)",
                "create table SEQ (seqName text, seqNo number)",
                "insert into SgtTerm values (50, 'Local', 1, '', '')",
                "insert into SgtHry values (10, 50)",
                "insert into SgtTerm values (10000001, 'Local child', 2, '', '')",
                "insert into SgtHry values (50, 10000001)",
                "insert into FamSgt values (4711, 47110, 10000001, 0)",
                "insert into SEQ values ('default', 10000002)"}
            db.Execute(sql)
        Next
        db.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        SimpleInterface.SetInternServerServices(New Integer() {})
        SetDataPath(oldDataPath)
    End Sub

End Class

<CollectionDefinition("Tree")>
Public Class TreeCollection
    Implements ICollectionFixture(Of TreeFixture)
End Class
