Imports IxsaLix.Data.Database

Public Class DatabaseTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own directory under the
    ''' temp path, and Dispose removes it.
    ''' </summary>
    Private ReadOnly meDir As String = Path.Combine(Path.GetTempPath(), "ixsalix_db_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(meDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' The delete is recursive, and its failure is swallowed so that a file still held open
            ' cannot fail a test that has already passed.
            Directory.Delete(meDir, True)
        Catch
        End Try
    End Sub

    <Fact>
    Public Sub Connector_WritesReadsBackAndKeepsTransactions()
        Dim dbPath As String = Path.Combine(meDir, "patents.db")
        Dim db As New Connector
        Assert.True(db.CreateDb(dbPath))
        Assert.True(db.Execute("create table docs (id integer primary key, docno text, pages integer, granted integer)"))

        ' A bare table name opens the table for writing; the row begun by AddNew is expected in
        ' the read-back once Close has run.
        Dim rs As RecordSet = db.GetRecordSet("docs")
        rs.AddNew()
        rs.ValNum("id") = 1
        rs.ValStr("docno") = "EP1000000"
        rs.ValNum("pages") = 12
        rs.ValBool("granted") = True
        rs.Close()

        ' The insert of id 2 is rolled back and that of id 3 committed, so the read-back must see
        ' ids 1 and 3 only.
        db.BeginTransaction()
        Assert.True(db.Execute("insert into docs (id, docno) values (2, 'US2000000')"))
        db.RollbackTransaction()
        db.BeginTransaction()
        Assert.True(db.Execute("insert into docs (id, docno) values (3, 'DE3000000')"))
        db.CommitTransaction()
        db.Close()

        ' A second connector opens the file again through Connect and sees what the first wrote.
        Dim db2 As New Connector
        Assert.True(db2.Connect(dbPath))
        Assert.Equal(SipConnection.ConnectionType.sqLite, db2.DatabaseType)
        Dim back As RecordSet = db2.GetRecordSet("select * from docs order by id")
        Assert.True(back.ReadNext)
        Assert.Equal("EP1000000", back.ValStr("docno"))
        ' Numeric columns read back as Long, so the expected values carry the L suffix.
        Assert.Equal(12L, back.ValNum("pages"))
        Assert.True(back.ValBool("granted"))
        Assert.True(back.ReadNext)
        Assert.Equal(3L, back.ValNum("id"))
        Assert.False(back.ReadNext)
        back.Close()

        Assert.Contains("docs", db2.GetTableList())
        Assert.True(db2.TableExists("docs"))
        Assert.False(db2.TableExists("nosuch"))
        ' With ids 1 and 3 stored, the expected free id is 2, the one the rolled-back insert left
        ' unused.
        Assert.Equal(2L, db2.GetFreeId("docs", "id"))
        db2.Close()
    End Sub

    <Fact>
    Public Sub Connector_ReportsMissingFileAndBadSql()
        Dim db As New Connector
        Dim ex As Exception = Nothing
        ' With an exception argument, Connect on a missing file returns False and hands back the
        ' FileNotFoundException instead of creating the file.
        Assert.False(db.Connect(Path.Combine(meDir, "missing.db"), ex))
        Assert.IsType(Of FileNotFoundException)(ex)

        Assert.True(db.CreateDb(Path.Combine(meDir, "empty.db")))
        Dim sqlEx As Exception = Nothing
        ' Failing SQL gives False and the exception through the last argument rather than
        ' throwing.
        Assert.False(db.Execute("insert into nosuch values (1)", 0, sqlEx))
        Assert.NotNull(sqlEx)
        Dim rsEx As Exception = Nothing
        Dim rs As RecordSet = db.GetRecordSet("select * from nosuch", rsEx)
        ' GetRecordSet does not throw on bad SQL; the failure shows only in LastQuerySuccessful
        ' and the exception argument.
        Assert.False(rs.LastQuerySuccessful)
        Assert.NotNull(rsEx)
        db.Close()
    End Sub

    <Fact>
    Public Sub ArrayInsert_TellsTheCallerWhenTheDatabaseRefusesARow()
        Dim db As New Connector
        Assert.True(db.CreateDb(Path.Combine(meDir, "members.db")))
        Assert.True(db.Execute("create table mem (memId integer primary key, docno text)"))
        Assert.True(db.Execute("insert into mem (memId, docno) values (101, 'EP1000001')"))
        Dim row As New RSValueList
        row.Add("memId", New RSKeyValue("memId", 101L))
        row.Add("docno", New RSKeyValue("docno", "EP1000002"))

        ' The member 101 is stored already, so the insert breaks the primary key.
        Dim rs As RecordSet = db.GetRecordSet("select memId, docno from mem")
        ' Unlike Execute, ArrayInsert must throw when the database refuses a row, here for the
        ' duplicate key 101.
        Assert.ThrowsAny(Of Exception)(Sub() rs.ArrayInsert("mem", {row}))
        rs.Close()
        db.Close()
    End Sub

End Class
