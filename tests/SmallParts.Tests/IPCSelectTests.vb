''' <summary>
''' The IPC picker (024) over its data file "IPC" beside the program, which FileIPCData builds
''' from an IpcSelect database (table sgtterm).
''' </summary>
Public Class IPCSelectTests

    ''' <summary>
    ''' Made once: every Itf keeps the data file open for reading.
    ''' </summary>
    Shared Sub New()
        CreateIpcDataFile()
    End Sub

    <Fact>
    Public Sub PickerChoosesAClassByKeyAndByTerm()
        Dim ipc As New IPCSelect.Itf
        Dim found As New List(Of IPCSelect.IPCItem)
        AddHandler ipc.ItemFound, Sub(itms) found.AddRange(itms)

        Dim itm As IPCSelect.IPCItem = ipc.GetItemByKey("A01B 5/00")
        Assert.Equal(100004, itm.Id)
        Assert.Equal("A01B 5/ 00", itm.GetKey(True))
        Assert.Equal("A01B 5/00", ipc.GetIPCName(100004))
        Assert.Equal(IPCSelect.IPCItemType.CpcAndIpc, itm.Type)
        Assert.Equal(New Integer() {100005}, itm.ChildList.ToArray)
        Assert.Equal(IPCSelect.IPCItemType.Classification, ipc.GetItemById(100005).Type)

        Dim byTerm() As IPCSelect.IPCItem = ipc.GetItemsByTerm("ploughs")
        Assert.Equal(New Integer() {100004, 100005}, byTerm.Select(Function(i) i.Id).ToArray)
        Assert.Equal(2, found.Count)
        Assert.Equal(3, ipc.GetItemsByKey("A01B", 10).Length)
    End Sub

    <Fact>
    Public Sub UnknownClassesAreNotFound()
        Dim ipc As New IPCSelect.Itf
        Assert.Null(ipc.GetItemByKey("H99Z 1/00"))
        Assert.Equal("", ipc.GetIPCName(999999))
        Assert.Empty(ipc.GetItemsByTerm("no such words"))
    End Sub

End Class
