''' <summary>
''' The classification data beside the program that IPCSelect reads (its file "IPC", which
''' FileIPCData builds from an IpcSelect database, table sgtterm). The VB test projects link this
''' file (tests/Shared).
''' </summary>
Module IpcDataFile

    Private made As Boolean

    ''' <summary>
    ''' Section A, class A01, subclass A01B, group A01B 5/00 (IPC and CPC) and under it the CPC-only
    ''' A01B 5/02. Made once: every IPCSelect.Itf keeps the data file open for reading.
    ''' </summary>
    Public Sub CreateIpcDataFile()
        If made Then Return
        Dim dbPath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ipcselect.db")
        If IO.File.Exists(dbPath) Then IO.File.Delete(dbPath)
        Dim cn As New IxsaLix.Data.Database.Connector
        cn.CreateDb(dbPath)
        cn.Execute("create table sgtterm (id integer, parid integer, txt text, c1 text, c2 text, c3 text, c4 text, c5 text, c6 text, c7 text, c8 text, " &
                   "c9 text, c10 text, c11 text, c12 text, c13 text, c14 text, c15 text, isIpc integer, isEcla integer, isIco integer, isCPC integer)")
        cn.Execute("insert into sgtterm values (100001, 100000, 'A HUMAN NECESSITIES', 'A','-','-','-','-','-','-','-','-','-','-','-','-','-','-', 1,0,0,1)")
        cn.Execute("insert into sgtterm values (100002, 100001, 'A01 AGRICULTURE', 'A','1','-','-','-','-','-','-','-','-','-','-','-','-','-', 1,0,0,1)")
        cn.Execute("insert into sgtterm values (100003, 100002, 'A01B SOIL WORKING', 'A','1','B','-','-','-','-','-','-','-','-','-','-','-','-', 1,0,0,1)")
        cn.Execute("insert into sgtterm values (100004, 100003, 'A01B 5/00  Ploughs with rolling non-driven tools', 'A','1','B','5','0','-','-','-','-','-','-','-','-','-','-', 1,0,0,1)")
        cn.Execute("insert into sgtterm values (100005, 100004, 'A01B 5/02  Ploughs with discs', 'A','1','B','5','2','-','-','-','-','-','-','-','-','-','-', 0,0,0,1)")
        cn.Close()

        Dim data As New IPCSelect.FileIPCData
        data.OpenForWrite(AppDomain.CurrentDomain.BaseDirectory & "\IPC")
        data.CreateList(dbPath)
        data.CloseFile()
        made = True
    End Sub

End Module
