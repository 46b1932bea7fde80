Imports IxsaLix.Data
Imports IxsaLix.Data.Database

Public Class SharedConnectionPdfRtfTests

    <Fact>
    Public Sub Connector_KeepsTheSharedConnectionOpenWhenTheOtherUserCloses()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "ixsalix_shared_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim dbPath As String = Path.Combine(dir, "family.db")
        Try
            Dim maker As New Connector
            Assert.True(maker.CreateDb(dbPath))
            Assert.True(maker.Execute("create table docs (id integer primary key, docno text)"))
            Assert.True(maker.Execute("insert into docs (id, docno) values (1, 'EP1000000')"))
            ' The database is built and closed before the two connectors under test open it.
            maker.Close()

            Dim first As New Connector
            Dim second As New Connector
            Assert.True(first.Connect(dbPath))
            Assert.True(second.Connect(dbPath))
            ' After the first connector closes, the second must still insert and read, so one
            ' user's Close must not end the connection the other still uses.
            first.Close()

            Assert.True(second.Execute("insert into docs (id, docno) values (2, 'US2000000')"))
            Dim rs As RecordSet = second.GetRecordSet("select docno from docs order by id")
            Assert.True(rs.ReadNext)
            ' The second ReadNext moves to row id 2, the row just inserted through the second
            ' connector.
            Assert.True(rs.ReadNext)
            Assert.Equal("US2000000", rs.ValStr("docno"))
            rs.Close()
            second.Close()
        Finally
            Try
                Directory.Delete(dir, True)
            Catch
            End Try
        End Try
    End Sub

    <Fact>
    Public Sub Pdf_WithObjWordInsideAnObjectStillLoads()
        Dim ms As New MemoryStream
        Dim put = Sub(s As String) ms.Write(Text.Encoding.ASCII.GetBytes(s), 0, s.Length)
        put("%PDF-1.4" & vbLf)
        put("1 0 obj << /Type /Catalog /Pages 2 0 R >> endobj" & vbLf)
        ' The title text contains the word "obj" inside an object, which the parser must get past
        ' to finish loading.
        put("2 0 obj << /Title (Brake disc obj) >> endobj" & vbLf)
        put("%%EOF" & vbLf)
        Dim pdfBytes As Byte() = ms.ToArray

        ' Parsing runs on a background thread so an endless loop fails the 10-second Join instead
        ' of hanging the test process.
        Dim loader As New System.Threading.Thread(Sub() Call New PDF.Document(pdfBytes).ExtractImage())
        loader.IsBackground = True
        loader.Start()
        Assert.True(loader.Join(10000), "parsing the PDF did not end")
    End Sub

    <Fact>
    Public Sub Rtf_HexEscapeRightAfterAControlWordKeepsItsCharacter()
        Dim doc As New RTF.Document
        ' The hex escape \'c4 follows the \b control word directly, so the control word must end
        ' at the backslash and the escape still yield its character.
        doc.RTF = "{\rtf1\ansi\b\'c4bt\b0  wheel}"
        ' Each run's escapes are turned into plain characters and the runs joined, so the check
        ' sees the text as displayed.
        Dim text As String = String.Join("", doc.Elements.Values.Cast(Of RTF.Text).Select(Function(t) RTF.Text.ConvertToNonRTF(t.Text)))
        Assert.StartsWith("Äbt", text)
    End Sub

End Class
