Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports IxsaLix.Data.XML
Imports SipServerComm

''' <summary>
''' The Excel exports (022): the result list with the columns the user ticks, and the countries per
''' year of an analysis; each .xlsx is read back.
''' </summary>
Public Class ExcelExportTests

    ''' <summary>
    ''' Shared test user that the export form receives.
    ''' </summary>
    Private Shared ReadOnly Anna As New IxsaLix.Types.User(7, "anna")

    ''' <summary>The rows of the first sheet, each as its cells' texts.</summary>
    Public Shared Function ReadSheet(ByVal path As String) As List(Of String())
        ' Only the first worksheet part is read, and the cells of each row are taken in element
        ' order.
        Dim rows As New List(Of String())
        Using doc As SpreadsheetDocument = SpreadsheetDocument.Open(path, False)
            Dim wb As WorkbookPart = doc.WorkbookPart
            Dim sst As SharedStringTablePart = wb.GetPartsOfType(Of SharedStringTablePart)().FirstOrDefault()
            For Each r As Row In wb.WorksheetParts.First().Worksheet.Descendants(Of Row)()
                ' A shared-string cell holds an index into the shared string table; for example,
                ' value "2" yields the text of the third item. Any other cell yields its CellValue
                ' text as it stands.
                rows.Add(r.Elements(Of Cell)().Select(
                    Function(c) If(c.DataType IsNot Nothing AndAlso c.DataType.Value = CellValues.SharedString,
                                   sst.SharedStringTable.Elements(Of SharedStringItem)().ElementAt(CInt(c.CellValue.Text)).InnerText,
                                   c.CellValue.Text)).ToArray())
            Next
        End Using
        Return rows
    End Function

    ''' <summary>
    ''' Deletes any file left under this name in the temp folder, so a read-back cannot pass on an
    ''' old export.
    ''' </summary>
    Public Shared Function TempFile(ByVal name As String) As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), name)
        If IO.File.Exists(path) Then IO.File.Delete(path)
        Return path
    End Function

    ''' <summary>The document download's reply: one family of two documents, their titles, applicants and dates.</summary>
    Private Shared Function DataReply() As String
        ' Builds the download reply as Manager tables. Documents 501 and 502 (members 101 and 102)
        ' share family 9. Document 501 has applicants 11 and 12, and document 502 has applicant
        ' 13.
        Dim x As New Manager
        InternServer.AddTable(x, "Title", {"docId", "title", "orgCC", "orgDocNo", "orgKd", "orgLg"},
                              {New Object() {"501", "Pump", "", "", "", "en"}, New Object() {"502", "Valve", "", "", "", "en"}})
        InternServer.AddTable(x, "Applicant", {"docId", "auId", "ass"},
                              {New Object() {"501", "11", "ACME"}, New Object() {"501", "12", "Umbrella"}, New Object() {"502", "13", "Initech"}})
        InternServer.AddTable(x, "Family", {"docId", "memId", "famId", "cc", "docNo", "kd", "filed", "pubDat", "rs"},
                              {New Object() {"501", "101", "9", "EP", "1234567", "A1", #2/1/2019#, #3/1/2020#, "4"},
                               New Object() {"502", "102", "9", "US", "7654321", "B2", #2/1/2019#, #6/1/2021#, "4"}})
        InternServer.AddTable(x, "Biblio", {"docId", "pubDat", "filed", "rs", "priocc", "priono", "priokd", "priofiled"},
                              {New Object() {"501", #3/1/2020#, #2/1/2019#, "4", "DE", "1000", "A", #1/1/2018#},
                               New Object() {"502", #6/1/2021#, #2/1/2019#, "4", "DE", "1000", "A", #1/1/2018#}})
        Return x.Source
    End Function

    ''' <summary>
    ''' Keeps the text before the first space of the date's default ToString; for a midnight date
    ''' this is the date part alone.
    ''' </summary>
    Private Shared Function DateText(ByVal d As Date) As String
        Return d.ToString().Split(" "c)(0)
    End Function

    <Fact>
    Public Sub ResultListIsExportedWithTheTickedColumns()
        ' Only the download request gets data; the user-option and additional-field requests get
        ' an empty reply.
        Dim svr As InternServer = InternServer.Register(
            Function(p, req) If(p = ServerObject.Type.C_DATADOWNLOAD, DataReply(), ""),
            ServerObject.Type.C_DATADOWNLOAD, ServerObject.Type.UserOption, ServerObject.Type.InAddFldNew)
        Dim path As String = TempFile("exports_list.xlsx")
        ' The document ids and member ids are given in matching order.
        Dim frm As New InExport.FormExcelExport({501, 502}, {101L, 102L}, Anna)
        frm.Show()
        ' the user clears every column, ticks title, published and applicant, and saves
        InternServer.ClickControl(InternServer.Find(Of System.Windows.Forms.Control)(frm, "btnChkAll"))
        For Each chk As String In {"chkBxTitle", "chkBxPub", "chkBxApp"}
            InternServer.Find(Of CheckBox)(frm, chk).Checked = True
        Next
        Dim tm As Timer = FileDialogs.SavingAs(path)
        Try
            InternServer.ClickControl(InternServer.Find(Of System.Windows.Forms.Control)(frm, "btnOk"))
        Finally
            tm.Stop()
            ' The form is disposed in Finally, so it is released even if the save step fails.
            frm.Dispose()
        End Try

        Dim rows As List(Of String()) = ReadSheet(path)
        ' DocNo comes first although no box was ticked for it.
        Assert.Equal({"DocNo", "Title", "Published", "Applicant"}, rows(0))
        Assert.Equal({"US 7654321 B2", "Valve", DateText(#6/1/2021#), "Initech"}, rows(1))
        ' The two applicants of document 501 share one cell, joined by a comma and a line break.
        Assert.Equal({"EP 1234567 A1", "Pump", DateText(#3/1/2020#), "ACME," & Environment.NewLine & "Umbrella"}, rows(2))
        ' each header stands in the column of its cells, and the workbook is valid
        Using doc As SpreadsheetDocument = SpreadsheetDocument.Open(path, False)
            ' The validator must report no errors for the whole package.
            Assert.Empty(New DocumentFormat.OpenXml.Validation.OpenXmlValidator().Validate(doc).Select(Function(v) v.Description))
            For Each r As Row In doc.WorkbookPart.WorksheetParts.First().Worksheet.Descendants(Of Row)()
                ' Every row's cells carry the references A to D in order, so no header or value
                ' lands in a shifted column.
                Assert.Equal({"A", "B", "C", "D"}, r.Elements(Of Cell)().Select(Function(c) c.CellReference.Value).ToArray())
            Next
        End Using
        ' the ticks are kept as the user's options, one flag a column: 1 title, 7 applicant, 10
        ' published (4 to 6, rank and status, are not among the columns that "all" clears)
        Dim optStr As String = Nothing
        ' Scans the optionList of every user-option request. The last non-empty exclexp_opt value
        ' found is the one checked.
        For Each x As Manager In svr.RequestsFor(ServerObject.Type.UserOption)
            If x.SetTable("optionList") Then
                While Not x.EOF
                    If x.ValStr("name") = "exclexp_opt" AndAlso x.ValStr("value") <> "" Then optStr = x.ValStr("value")
                    x.MoveNext()
                End While
            End If
        Next
        Assert.Equal("0100111100100000000000000", optStr)
    End Sub

    <Fact>
    Public Sub EachRowTakesTheAdditionalFieldOfItsOwnDocument()
        ' the user's field "Status", with a value for each of the two members of the family
        Dim fields As New Manager
        ' Field 5000 holds the value open for document 501 and granted for 502, each tied to its
        ' own member id.
        InternServer.AddTable(fields, "FieldList", {"id", "name"}, {New Object() {"5000", "Status"}})
        InternServer.AddTable(fields, "FieldValues", {"id", "value", "docId", "memId", "lModUserId", "lModUserName", "lModTime"},
                              {New Object() {"5000", "open", "501", "101", "7", "anna", #1/1/2020#},
                               New Object() {"5000", "granted", "502", "102", "7", "anna", #1/1/2020#}})
        ' Download data as before; the field request now gets the field tables, and every other
        ' request gets an empty reply.
        InternServer.Register(
            Function(p, req) If(p = ServerObject.Type.C_DATADOWNLOAD, DataReply(), If(p = ServerObject.Type.InAddFldNew, fields.Source, "")),
            ServerObject.Type.C_DATADOWNLOAD, ServerObject.Type.UserOption, ServerObject.Type.InAddFldNew)
        Dim path As String = TempFile("exports_fields.xlsx")
        Dim frm As New InExport.FormExcelExport({501, 502}, {101L, 102L}, Anna)
        frm.Show()
        ' the user clears every column, ticks the title and the field, and saves
        InternServer.ClickControl(InternServer.Find(Of System.Windows.Forms.Control)(frm, "btnChkAll"))
        InternServer.Find(Of CheckBox)(frm, "chkBxTitle").Checked = True
        ' Ticks the first additional field (Status) through column 0 of its grid.
        InternServer.Find(Of DataGridView)(frm, "lstAddFlds").Rows(0).Cells(0).Value = True
        Dim tm As Timer = FileDialogs.SavingAs(path)
        Try
            InternServer.ClickControl(InternServer.Find(Of System.Windows.Forms.Control)(frm, "btnOk"))
        Finally
            tm.Stop()
            frm.Dispose()
        End Try

        Dim rows As List(Of String()) = ReadSheet(path)
        Assert.Equal({"DocNo", "Title", "Status"}, rows(0))
        ' Each row takes the value of its own document: 502 shows granted, 501 shows open.
        Assert.Equal({"US 7654321 B2", "Valve", "granted"}, rows(1))
        Assert.Equal({"EP 1234567 A1", "Pump", "open"}, rows(2))
    End Sub

End Class
