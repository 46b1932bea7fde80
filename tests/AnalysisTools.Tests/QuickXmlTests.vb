Imports IxsaLix.Data.Database

''' <summary>
''' QuickXml (008): a server XML string read through the SAX reader (the MSXML2 replacement) into
''' the local SQLite database.
''' </summary>
Public Class QuickXmlTests

    ''' <summary>
    ''' Each test gets its own file named after it, and any file left by an earlier run is deleted
    ''' first, so no rows carry over; bib has no pf column, and tmp_title is there for the tests
    ''' that load into prefixed or named tables.
    ''' </summary>
    Private Shared Function CreateQuickXmlDb(ByVal name As String) As String
        Dim dbPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "analysistools_" & name & ".db")
        If IO.File.Exists(dbPath) Then IO.File.Delete(dbPath)
        Dim cn As New Connector
        cn.CreateDb(dbPath)
        cn.Execute("create table bib (an integer, pd datetime, cc text)")
        cn.Execute("create table title (an integer, tt text)")
        cn.Execute("create table ipc (icd integer, ici text, ict integer)")
        cn.Execute("create table tmp_title (an integer, tt text)")
        cn.Close()
        Return dbPath
    End Function

    ''' <summary>
    ''' Opens a fresh connection and returns one string per row, with its columns joined by "|" in
    ''' column-index order; the rows come in whatever order the SQL gives, which is why callers
    ''' expecting more than one row add an order by.
    ''' </summary>
    Private Shared Function Rows(ByVal dbPath As String, ByVal sql As String) As String()
        Dim cn As New Connector
        Assert.True(cn.Connect(dbPath))
        Dim rs As RecordSet = cn.GetRecordSet(sql)
        Dim result As New List(Of String)
        While rs.ReadNext
            result.Add(String.Join("|", Enumerable.Range(0, rs.Columns.Count).Select(Function(i) rs(i).ToString)))
        End While
        rs.Close()
        cn.Close()
        Return result.ToArray
    End Function

    <Fact>
    Public Sub ServerXmlIsImportedIntoTheTables()
        Dim dbPath As String = CreateQuickXmlDb("new")
        ' new layout (SipVersion): one element per column; pf is no column of bib and is left out
        Dim xml As String = "<Search SipVersion=""1"">" &
            "<bib TabVersion=""1""><Row><an>1</an><pd>20200315</pd><cc>DE</cc><pf>3</pf></Row><Row><an>2</an><pd>20210101</pd><cc>EP</cc></Row></bib>" &
            "<title TabVersion=""1""><Row><an>1</an><tt>Bremsscheibe f&amp;#252;r Fahrzeuge</tt></Row></title>" &
            "<ipc TabVersion=""1""><Row><icd>1</icd><ici>F16D</ici><ict>1</ict></Row><Row><icd>1</icd><ici>F16D</ici><ict>3</ict></Row><Row><icd>2</icd><ici>B60T</ici><ict>2</ict></Row></ipc>" &
            "</Search>"
        ' Init is called with the same database path before any import call, in every test here.
        Dim itf As New QuickXml.Itf()
        itf.Init(dbPath)

        Assert.True(itf.SetSource(xml, Nothing, dbPath, True))

        ' pd arrives as 20200315 and is expected to be stored so that SQLite date() yields
        ' 2020-03-15; the pf element of row 1 must be dropped, because bib has no such column,
        ' without losing the row.
        Assert.Equal({"1|DE|2020-03-15", "2|EP|2021-01-01"}, Rows(dbPath, "select an, cc, date(pd) from bib order by an"))
        ' The XML parser turns "&amp;#252;" into "&#252;", and the import is expected to resolve
        ' that reference again, so the stored title reads "für".
        Assert.Equal({"1|Bremsscheibe für Fahrzeuge"}, Rows(dbPath, "select an, tt from title"))
        ' ipc is rebuilt with one row per class and document, keeping the highest type
        Assert.Equal({"1|F16D|3", "2|B60T|2"}, Rows(dbPath, "select icd, ici, ict from ipc order by icd"))
    End Sub

    <Fact>
    Public Sub IndentedServerXmlKeepsEachRowsValues()
        ' The columns are also in another order here (an, cc, pd) than in the table (an, pd, cc),
        ' so the values have to be matched by element name, not by position.
        Dim dbPath As String = CreateQuickXmlDb("indented")
        ' new layout written one element a line: the indentation between the columns is no value
        Dim xml As String = "<Search SipVersion=""1"">" & vbLf &
            "  <bib TabVersion=""1"">" & vbLf &
            "    <Row>" & vbLf & "      <an>1</an>" & vbLf & "      <cc>DE</cc>" & vbLf & "      <pd>20200315</pd>" & vbLf & "    </Row>" & vbLf &
            "    <Row>" & vbLf & "      <an>2</an>" & vbLf & "      <cc>EP</cc>" & vbLf & "      <pd>20210101</pd>" & vbLf & "    </Row>" & vbLf &
            "  </bib>" & vbLf &
            "</Search>"
        Dim itf As New QuickXml.Itf()
        itf.Init(dbPath)

        Assert.True(itf.XmlToDb(xml, Nothing, dbPath))

        Assert.Equal({"1|DE|2020-03-15", "2|EP|2021-01-01"}, Rows(dbPath, "select an, cc, date(pd) from bib order by an"))
    End Sub

    <Fact>
    Public Sub OldLayoutTakesRowsFromAttributesIntoPrefixedTables()
        Dim dbPath As String = CreateQuickXmlDb("old")
        Dim xml As String = "<Search><title><v an=""7"" tt=""Kolben""/><v an=""8"" tt=""Zylinder""/></title></Search>"
        Dim itf As New QuickXml.Itf()
        itf.Init(dbPath)

        ' Attributes of each <v> element become the columns, and the "tmp_" argument sends the
        ' title rows to tmp_title, which is why title itself has to stay empty.
        Assert.True(itf.XmlToDb(xml, Nothing, dbPath, False, "tmp_"))

        Assert.Equal({"7|Kolben", "8|Zylinder"}, Rows(dbPath, "select an, tt from tmp_title order by an"))
        Assert.Empty(Rows(dbPath, "select an from title"))
    End Sub

    <Fact>
    Public Sub OneTableOfTheXmlIsLoadedIntoTheGivenTable()
        Dim dbPath As String = CreateQuickXmlDb("onetable")
        Dim xml As String = "<Search><title><v an=""7"" tt=""Kolben""/></title><bib><v an=""1"" cc=""DE""/></bib></Search>"
        Dim itf As New QuickXml.Itf()
        itf.Init(dbPath)

        ' The argument order differs from XmlToDb, with the database path second; only the XML
        ' table "title" is read, and its rows go into "tmp_title".
        Assert.True(itf.XmlTableToDb(xml, dbPath, Nothing, "tmp_title", "title"))

        ' the title rows go into tmp_title, the bib rows nowhere
        Assert.Equal({"7|Kolben"}, Rows(dbPath, "select an, tt from tmp_title order by an"))
        Assert.Empty(Rows(dbPath, "select an from title"))
        ' The bib element of the same XML is skipped entirely, so bib stays empty too.
        Assert.Empty(Rows(dbPath, "select an from bib"))
    End Sub

    <Fact>
    Public Sub MalformedXmlIsReportedAndNothingIsWritten()
        Dim dbPath As String = CreateQuickXmlDb("malformed")
        Dim messageBoxes As Integer = 0
        ' The error is reported in a message box; this timer closes every open MessageBoxForm
        ' every 100 ms and counts it, so the modal box cannot block the test. The ToArray copy is
        ' needed because closing a form changes Application.OpenForms during the loop.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray
                                   If frm.GetType.Name = "MessageBoxForm" Then
                                       messageBoxes += 1
                                       frm.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Dim itf As New QuickXml.Itf()
        itf.Init(dbPath)

        ' Row is never closed, so the XML is malformed; XmlToDb has to return False and not throw.
        Assert.False(itf.XmlToDb("<Search SipVersion=""1""><bib TabVersion=""1""><Row><an>1</an></bib></Search>", Nothing, dbPath))

        t.Stop()
        ' Exactly one message box is expected, and bib has to stay empty even though an 1 was read
        ' before the error.
        Assert.Equal(1, messageBoxes)
        Assert.Empty(Rows(dbPath, "select an from bib"))
    End Sub

End Class
