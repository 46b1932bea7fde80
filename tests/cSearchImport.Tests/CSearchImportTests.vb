<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' 013: Button1 turns a cSearch database into .INAVHL highlight files; 014: DbConnect and
''' SipRecordset over the ADODB replacement, on SQLite files made here.
''' </summary>
Public Class CSearchImportTests

    <Fact>
    Public Sub ButtonWritesOneHighlightFilePerSchema()
        Dim dir As String = NewDir()
        ' Schema 1 has three terms and 2 has one; id 99 and id 7 have no row in ftSveName. Those
        ' two are expected in DefaultSchema.INAVHL and Schema7.INAVHL.
        Dim db As String = MakeDb(dir,
            "INSERT INTO ftSveName VALUES (1, 'Chemie')",
            "INSERT INTO ftSveName VALUES (2, 'Motor')",
            "INSERT INTO ftTerms (id, term, Bold, FC, BC) VALUES (1, 'acid', 1, 255, 0)",
            "INSERT INTO ftTerms (id, term, Bold, FC, BC) VALUES (1, 'base', 1, 255, 0)",
            "INSERT INTO ftTerms (id, term, Bold, FC, BC) VALUES (1, 'salt', 0, 0, 65535)",
            "INSERT INTO ftTerms (id, term, Bold, FC, BC) VALUES (2, 'piston', 0, 0, 0)",
            "INSERT INTO ftTerms (id, term, Bold, FC, BC) VALUES (99, 'patent', 1, 0, 0)",
            "INSERT INTO ftTerms (id, term, Bold, FC, BC) VALUES (7, 'valve', 0, 16711680, 0)")
        ' The setting that Button1 reads the database path from.
        Dim settings = CType(GetType(cSearchImport.Form1).Assembly.GetType("cSearchImport.My.MySettings") _
                             .GetProperty("Default").GetValue(Nothing, Nothing), Configuration.SettingsBase)
        ' My.MySettings is Friend in the application's assembly, so it is reached through
        ' reflection; Button1 opens the database named by this setting.
        settings("cSearchDbPath") = db

        Dim oldDir As String = Environment.CurrentDirectory
        ' The files are expected in the current directory, so the test switches to its own folder
        ' and restores the old one in Finally. Because this is process-wide state, parallel test
        ' runs are disabled for the assembly.
        Environment.CurrentDirectory = dir
        Try
            Using frm As New cSearchImport.Form1()
                frm.Show()
                CType(frm.Controls("Button1"), Button).PerformClick()
            End Using
        Finally
            Environment.CurrentDirectory = oldDir
        End Try

        Assert.Equal({"Chemie.INAVHL", "DefaultSchema.INAVHL", "Motor.INAVHL", "Schema7.INAVHL"},
                     Directory.GetFiles(dir, "*.INAVHL").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        ' acid and base share the bold red group; salt has a group of its own.
        Dim groups = XDocument.Load(Path.Combine(dir, "Chemie.INAVHL")).Root.Elements("group").ToArray()
        ' acid and base have the same Bold, FC and BC (1, 255, 0) and so are expected in one
        ' group, while salt (0, 0, 65535) gets a separate group.
        Assert.Equal({"acid base", "salt"}, groups.Select(Function(g) String.Join(" ", g.Elements("synonym").Select(Function(s) s.@expression))).ToArray())
        Assert.Equal({"True", "False"}, groups.Select(Function(g) g.@bold).ToArray())
        Assert.Equal("10", groups(0).Element("synonym").@priority)
        ' piston has neither colour nor bold: Motor is written without groups.
        Assert.Empty(XDocument.Load(Path.Combine(dir, "Motor.INAVHL")).Root.Elements("group"))
        Assert.Equal("patent", XDocument.Load(Path.Combine(dir, "DefaultSchema.INAVHL")).Root.Element("group").Element("synonym").@expression)
    End Sub

    <Fact>
    Public Sub DbConnectWritesRowsThatReadBack()
        Dim db As String = MakeDb(NewDir(), "INSERT INTO ftSveName VALUES (1, 'Chemie')")
        Dim cn As New DbConnect()
        ' The second argument False gives a writable connection; with True, as on rd below, GetRs
        ' for writing returns Nothing.
        Assert.True(cn.Connect(db, False, True))
        ' A bare table name is read as Select * from it.
        Dim rs As SipRecordset = cn.GetRs("ftSveName", True)
        ' AddNew followed by Update inserts row 2. MoveFirst then goes back to row 1, so the
        ' second Update renames Chemie to Chemistry.
        rs.AddNew()
        rs.ValNum("id") = 2
        rs.ValStr("Name") = "Motor"
        rs.Update()
        rs.MoveFirst()
        rs.ValStr("Name") = "Chemistry"
        rs.Update()
        rs.Close()
        ' Execute returns the number of rows affected, here the one row with id 2.
        Assert.Equal(1, cn.Execute("UPDATE ftSveName SET Name = 'Engine' WHERE id = 2"))
        cn.CloseCn()

        Dim rd As New DbConnect()
        Assert.True(rd.Connect(db, True, True))
        Dim rs2 As SipRecordset = rd.GetRs("SELECT id, Name FROM ftSveName ORDER BY id")
        Assert.Equal(2, rs2.RecordCount)
        Assert.Equal("Chemistry", rs2.ValStr("Name"))
        rs2.MoveNext()
        ' ValNum gives a Long, hence 2L.
        Assert.Equal(2L, rs2.ValNum("id"))
        Assert.Equal("Engine", rs2.ValStr("Name"))
        ' No write recordset on a read-only connection.
        Assert.Null(rd.GetRs("ftSveName", True))
        rd.CloseCn()
    End Sub

    <Fact>
    Public Sub MissingDatabaseIsNotConnected()
        Dim missing As String = Path.Combine(NewDir(), "cSearch.mdb")
        Dim cn As New DbConnect()
        ' A missing file is not connected and is not created as an empty database, so later GetRs
        ' calls return Nothing.
        Assert.False(cn.Connect(missing, True, True))
        Assert.False(File.Exists(missing))
        Assert.Null(cn.GetRs("SELECT id, Name FROM ftSveName"))
    End Sub

    <Fact>
    Public Sub FailedQueryGivesItsErrorNumber()
        Dim cn As New DbConnect()
        Assert.True(cn.Connect(MakeDb(NewDir()), True, True))
        Dim errNo As Integer = 0
        ' errNo is filled by reference when the query fails, and the recordset is Nothing.
        Assert.Null(cn.GetRs("SELECT id FROM ftNothing", False, 0, False, errNo))
        ' The provider's number for a missing table.
        Assert.Equal(&H80040E37, errNo)
        cn.CloseCn()
    End Sub

    <Fact>
    Public Sub EmptyTablesGiveNoRowsAndNoFiles()
        Dim dir As String = NewDir()
        Dim db As String = MakeDb(dir)
        Dim cn As New DbConnect()
        Assert.True(cn.Connect(db, True, True))
        Assert.True(cn.tableExists("ftTerms"))
        Assert.False(cn.tableExists("ftNothing"))
        Dim rs As SipRecordset = cn.GetRs("ftTerms")
        ' On an empty table EOF is True at once, RecordCount is 0 and ValStr returns an empty
        ' string.
        Assert.True(rs.EOF)
        Assert.Equal(0, rs.RecordCount)
        Assert.Equal("", rs.ValStr("term"))
        cn.CloseCn()

        Dim oldDir As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = dir
        Try
            ' With no rows in either table the importer writes no highlight file.
            Call New cSearchImport.CSearchImporter(db).Import()
        Finally
            Environment.CurrentDirectory = oldDir
        End Try
        Assert.Empty(Directory.GetFiles(dir, "*.INAVHL"))
    End Sub

    Private Shared Function NewDir() As String
        ' A new GUID folder under the temp path keeps each test's database and output apart from
        ' every other test.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "cSearchImport.Tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>
    ''' A cSearch database: an empty file is an empty SQLite database, whose tables are made through
    ''' DbConnect.
    ''' </summary>
    Private Shared Function MakeDb(ByVal dir As String, ByVal ParamArray rows() As String) As String
        Dim db As String = Path.Combine(dir, "cSearch.db")
        File.WriteAllBytes(db, New Byte() {})
        Dim cn As New DbConnect()
        cn.Connect(db, False, True)
        cn.Execute("CREATE TABLE ftSveName (id INTEGER PRIMARY KEY, Name TEXT)")
        ' ftTerms has its own key tid, so several terms can share one schema id, as the rows in
        ' the first test do.
        cn.Execute("CREATE TABLE ftTerms (tid INTEGER PRIMARY KEY, id INTEGER, term TEXT, Bold BOOLEAN, FC INTEGER, BC INTEGER)")
        For Each row As String In rows
            cn.Execute(row)
        Next
        cn.CloseCn()
        Return db
    End Function

End Class
