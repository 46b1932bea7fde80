''' <summary>
''' The IPC picker (024) over its data file "IPC" beside the program, which FileIPCData builds
''' from an IpcSelect database (table sgtterm).
''' </summary>
Public Class IPCSelectTests

    ''' <summary>
    ''' Made once: every Itf keeps the data file open for reading.
    ''' </summary>
    Shared Sub New()
        ' The shared constructor runs once, before the first test of this class creates an Itf, so
        ' both picker tests read the same data file.
        CreateIpcDataFile()
    End Sub

    <Fact>
    Public Sub PickerChoosesAClassByKeyAndByTerm()
        Dim ipc As New IPCSelect.Itf
        Dim found As New List(Of IPCSelect.IPCItem)
        ' ItemFound hands over a batch of items at a time. The handler gathers them all so the
        ' total can be checked against the array that GetItemsByTerm returns.
        AddHandler ipc.ItemFound, Sub(itms) found.AddRange(itms)

        ' The lookup takes the key without a space after the slash. GetKey(True) gives the padded
        ' form "A01B 5/ 00", while GetIPCName gives back the unpadded form.
        Dim itm As IPCSelect.IPCItem = ipc.GetItemByKey("A01B 5/00")
        Assert.Equal(100004, itm.Id)
        Assert.Equal("A01B 5/ 00", itm.GetKey(True))
        Assert.Equal("A01B 5/00", ipc.GetIPCName(100004))
        Assert.Equal(IPCSelect.IPCItemType.CpcAndIpc, itm.Type)
        ' ChildList holds ids rather than items, so the child 100005 is fetched by id. Its type is
        ' Classification, unlike its parent, which is CpcAndIpc.
        Assert.Equal(New Integer() {100005}, itm.ChildList.ToArray)
        Assert.Equal(IPCSelect.IPCItemType.Classification, ipc.GetItemById(100005).Type)

        Dim byTerm() As IPCSelect.IPCItem = ipc.GetItemsByTerm("ploughs")
        ' The term matches both the parent and its child, and they come back in ascending id
        ' order.
        Assert.Equal(New Integer() {100004, 100005}, byTerm.Select(Function(i) i.Id).ToArray)
        ' One ItemFound item per result, so the event total equals the two items returned.
        Assert.Equal(2, found.Count)
        ' A prefix search on "A01B" with a limit of 10 yields three items, so the limit does not
        ' cut the result here.
        Assert.Equal(3, ipc.GetItemsByKey("A01B", 10).Length)
    End Sub

    <Fact>
    Public Sub UnknownClassesAreNotFound()
        Dim ipc As New IPCSelect.Itf
        ' Each lookup has its own empty answer: an unknown key gives Nothing, an unknown id gives
        ' an empty name and an unmatched term gives an empty array.
        Assert.Null(ipc.GetItemByKey("H99Z 1/00"))
        Assert.Equal("", ipc.GetIPCName(999999))
        Assert.Empty(ipc.GetItemsByTerm("no such words"))
    End Sub

    ''' <summary>
    ''' UpdateIpcKey writes each class's key into the IpcSelect database that CreateIPCList read.
    ''' </summary>
    <Fact>
    Public Sub KeysAreWrittenIntoTheLoadedDatabase()
        Dim dbPath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ipckeys.db")
        ' The file is deleted first, so CreateDb starts empty and the single insert below is the
        ' only row.
        If IO.File.Exists(dbPath) Then IO.File.Delete(dbPath)
        Dim cn As New IxsaLix.Data.Database.Connector
        cn.CreateDb(dbPath)
        ' The columns c1 to c15 hold the parts of a key, isIpc to isCPC are type flags, and ipckey
        ' receives the computed key.
        cn.Execute("create table sgtterm (id integer primary key, parid integer, txt text, c1 text, c2 text, c3 text, c4 text, c5 text, c6 text, c7 text, c8 text, " &
                   "c9 text, c10 text, c11 text, c12 text, c13 text, c14 text, c15 text, isIpc integer, isEcla integer, isIco integer, isCPC integer, ipckey text)")
        ' ipckey starts as an empty string, so whatever is read back later can only have come from
        ' UpdateIpcKey.
        cn.Execute("insert into sgtterm values (100001, 100000, 'A01B 5/00', 'A','1','B','5','0','-','-','-','-','-','-','-','-','-','-', 1,0,0,0, '')")
        cn.Close()

        Dim data As New IPCSelect.FileIPCData
        ' CreateIPCList must read the database first, because UpdateIpcKey writes back into the
        ' database that was loaded.
        data.CreateIPCList(dbPath)
        data.UpdateIpcKey()
        cn.Connect(dbPath)
        ' The parts A, 1, B, 5 are joined with no space or padding, and the part 0 becomes "/00".
        ' The result differs from the txt column 'A01B 5/00'.
        Assert.Equal("A1B5/00", cn.GetRecordSet("select ipckey from sgtterm").ValStr("ipckey"))
        cn.Close()
    End Sub

End Class
