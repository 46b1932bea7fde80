' Builds the header row and the data rows of an Open XML spreadsheet export from a DataTable of
' result rows. AddColumnHeaders must run first. It places each shown table column at a fixed
' position, sorts those positions, and records the resulting column order in m_columnNameList,
' along with the column numbers of Legal Status and PDF-Link. CreateContentRow then walks that
' list for each DataRow and asks InsertRow for one cell per name, so data cells appear in the same
' order as their headers. Which columns exist depends on the flags in ShowColumn.showCol, and the
' cells themselves are made by EditCellValues.
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports IxsaLix.Diagnostics

''' <summary>
''' An instance carries state from AddColumnHeaders into every later CreateContentRow call. In this
''' class m_columnNameList is only appended to and never cleared, so one header pass and its content
''' rows belong to one instance.
''' </summary>
Public Class CreateRowsAndHeader

    Dim imgInsrtFaild As Boolean = False

    ''' <summary>
    ''' Header names in output column order. AddColumnHeaders appends to it and CreateContentRow
    ''' iterates it, so each entry becomes exactly one cell per data row.
    ''' </summary>
    Dim m_columnNameList As New List(Of String)
    ''' <summary>
    ''' The 1-based column number of the cell that InsertRow is building. CreateContentRow restarts
    ''' it at zero for each row, and InsertRow raises it once per non-empty column name.
    ''' </summary>
    Dim m_colIdx As Integer = 0
    ''' <summary>
    ''' Counts additional-field columns. It is reset at the start of the header pass, and while it
    ''' is still zero the first additional field triggers the SubType calculation. InsertRow also
    ''' adds to it.
    ''' </summary>
    Dim addFldCnt As Integer

    ''' <summary>
    ''' Maps an additional field Id to the position that orders its header among the others.
    ''' </summary>
    Dim addFldPos As New Dictionary(Of Long, Long)

    ''' <summary>
    ''' The 1-based column of the Legal Status header after sorting. It is set only when that header
    ''' is emitted and otherwise keeps its earlier value, which is 0 on a new instance.
    ''' </summary>
    Public LegalStatePos As Integer

    ''' <summary>
    ''' The 1-based column of the PDF-Link header after sorting. Data cells in this column hold a
    ''' single space, and callers can use this number to locate them.
    ''' </summary>
    Public pdfLinkPos As Integer = 0

    ''' <summary>
    ''' Builds one data row with the given 1-based row index and one cell per entry of
    ''' m_columnNameList, in that order. The cells therefore match the header row that
    ''' AddColumnHeaders produced on this instance.
    ''' </summary>
    Public Function CreateContentRow(ByVal resList As ResultListData, ByVal dr As DataRow, ByVal rowIndex As Integer, _
                    ByVal docNoIsLink As Boolean, ByVal addFldLst As List(Of SipServerComm.AdditionalField), _
                    ByVal shareStringTable As SharedStringTablePart, ByVal hyp As Boolean) As Row

        Dim lpos As Integer = 0
        ' Open XML row heights are in points, and CustomHeight makes the fixed height apply
        ' instead of an automatic one.
        Dim row As New Row() With {
            .RowIndex = CType(rowIndex, UInt32Value),
            .Height = 100,
            .CustomHeight = True
        }
        ' A row is 100 points tall when the image column is shown and 25 points when it is hidden.
        If ShowColumn.showCol.ImgCol = False Then
            row.Height = 25
        End If
        ' An exception that escapes a cell ends the loop without a message, and the row is
        ' returned with the cells appended up to that point.
        Try
            ' m_colIdx must start at zero for every row, because InsertRow increments it before
            ' each non-empty column and uses it as the cell's column number.
            m_colIdx = 0
            ' If AddColumnHeaders has not run on this instance, the list is empty and the row
            ' comes back with no cells.
            For Each cn As String In m_columnNameList

                ' Every name yields one cell, including an empty name, which yields a default
                ' cell, so the cell count equals the list length unless an exception stops the
                ' loop.
                row.Append(
                    InsertRow(resList, cn, dr, addFldLst, shareStringTable, hyp))
            Next
        Catch ex As Exception

        End Try

        Return (row)

    End Function

    ''' <summary>
    ''' Produces the cell for one column of dr. Most columns copy dr(columnName) as text. DocNo, and
    ''' Legal Status when hyp is set, go through the shared string table. Opposition is computed
    ''' from DocNo and Published, Filed and Published become date strings, and FamId may become
    ''' numeric. After the branch, the cell's StyleIndex is set to 1, which replaces any style the
    ''' cell was given.
    ''' </summary>
    Public Function InsertRow(ByVal resList As ResultListData, ByRef columnName As String, ByRef dr As DataRow, _
                              ByVal addFldLst As List(Of SipServerComm.AdditionalField), _
                              ByVal shareStringTable As SharedStringTablePart, ByVal hyp As Boolean) As Cell
        Dim edt As New EditCellValues
        Dim dt As Date
        Dim typeCode As String = ""
        Dim KeyD As String = ""
        ' This default cell is what comes back for an empty column name. It is also returned when
        ' an exception is raised before any branch assigns a cell.
        Dim cell As New Cell
        ' Inline string is only the default data type. Every non-empty name replaces this cell
        ' with one built by EditCellValues.
        cell.DataType = CellValues.InlineString
        Try
            ' columnName is passed ByRef, so a Nothing coming in is also turned into an empty
            ' string in the caller's variable.
            If columnName Is Nothing Or columnName Is DBNull.Value Then
                columnName = ""
            End If
            If columnName <> "" Then
                ' Empty names are skipped without advancing the counter, so the counter matches
                ' the position in the header list only for non-empty names.
                m_colIdx += 1
                If columnName = "DocNo" Then
                    ' DocNo always uses column 1. Position 1 is the smallest key in
                    ' AddColumnHeaders, so DocNo, when present, is the first header and m_colIdx
                    ' is also 1 here.
                    cell = edt.CreateShareTextCell(dr(columnName).ToString, 1, shareStringTable, hyp)
                ElseIf columnName = "Images" Then
                    cell = edt.CreateTextCell("", m_colIdx, False)

                    If imgInsrtFaild Then
                        edt.CreateTextCell("failed to export Image", 2, False)
                    End If
                ElseIf columnName = "Opposition" Then
                    ' GetOpposition receives the two-character prefix of the trimmed DocNo and its
                    ' third space-separated token. For "EP 1234567 A1" these are "EP" and "A1". A
                    ' DocNo of one character or less leaves both empty.
                    If dr("DocNo").ToString.Trim.Length > 1 Then
                        typeCode = dr("DocNo").ToString.Trim.Substring(0, 2)
                        KeyD = GetKD(dr("DocNo").ToString)
                    End If
                    ' Published is converted to Date implicitly, so a DBNull or non-date value
                    ' throws here and is reported by the catch block together with the DocNo.
                    Dim y As Date = dr("Published")
                    cell = edt.CreateTextCell(edt.GetDateString(SipServerComm.SipPatentMember.GetOpposition(y, typeCode, KeyD)), m_colIdx, False)

                ElseIf columnName = "Filed" Then
                    ' Date removes the time of day, but ToString still prints a midnight time in
                    ' the current culture's format, and this full string is what GetDateString
                    ' receives.
                    dt = dr(columnName)
                    cell = edt.CreateTextCell(edt.GetDateString(dt.Date.ToString.Trim), m_colIdx, False)
                ElseIf columnName = "Published" Then
                    Dim y As Date = dr(columnName)
                    cell = edt.CreateTextCell(edt.GetDateString(y.Date.ToString.Trim), m_colIdx, False)
                ElseIf columnName = "Legal Status" And hyp Then
                    ' This branch is reached only when hyp is set. Without hyp, Legal Status falls
                    ' through to the later branches and is written through CreateTextCell like any
                    ' other text.
                    cell = edt.CreateShareTextCell(dr(columnName).ToString, m_colIdx, shareStringTable, hyp)
                ElseIf columnName = "PDF-Link" Then
                    ' The PDF-Link cell holds a single space. Its column is recorded in pdfLinkPos
                    ' during the header pass.
                    cell = edt.CreateTextCell(" ", m_colIdx, False)

                ElseIf columnName = "FamId" Then
                    ' CreateNumericOrTextCell decides from the string value whether the family Id
                    ' is stored as a number or as text.
                    cell = edt.CreateNumericOrTextCell(dr(columnName).ToString, m_colIdx, False)

                ElseIf edt.AddFldSelected(columnName, addFldLst) Then
                    ' A selected additional field is written like ordinary text. The only
                    ' difference is that addFldCnt grows by one for each such cell.
                    cell = edt.CreateTextCell(dr(columnName).ToString, m_colIdx, False)

                    addFldCnt += 1
                Else
                    ' Every other column, such as Title, Abstract, Applicant, IPC or the comment
                    ' columns, copies the raw value of the same-named DataRow column as text.
                    cell = edt.CreateTextCell(dr(columnName).ToString, m_colIdx, False)

                End If
            End If

            ' Apply the appropriate cell format.

            cell.StyleIndex = 1UI

        Catch ex As Exception
            ' The error is reported and shown to the user with the row's DocNo. Execution then
            ' continues to the return, so the row still receives a cell for this column.
            ErrorReporting.ReportError(ex)
            MsgBox(ex.Message & Environment.NewLine & "Document: " & dr("DocNo").ToString)
        End Try
        Return cell
    End Function

    ''' <summary>
    ''' Returns the third space-separated token of patNo, trimmed, or an empty string when there are
    ''' fewer than three tokens. Splitting on single spaces turns repeated spaces into empty tokens,
    ''' so "EP  123 A1" yields "123" rather than "A1".
    ''' </summary>
    Private Function GetKD(ByVal patNo As String) As String

        Dim kd() As String = patNo.Split(" ")
        If kd.Length > 2 Then
            Return kd(2).Trim
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Builds the header row in a fixed order: DocNo 1, Images 2, Title 3, Abstract 4,
    ''' Filed 5, Published 6, Opposition 7, Applicant 8, Inventor 9, Legal Status 10, IPC 11,
    ''' CPC 12, Segment 13, Priority Doc. 14, Citation 15, PDF-Link 16, FamId 17, Patent Family
    ''' 18, then corporate abstract, comment and additional-field columns; the shown headers
    ''' stand in consecutive columns.
    ''' </summary>
    Public Function AddColumnHeaders(ByVal dt As DataTable, ByVal addFldLst As List(Of SipServerComm.AdditionalField)) As Row
        'create column header
        Dim posTitel, posAbstrakt, posOppo, posFiled, posPubl, posAppl, posInvent, posLegalStat, posSgt, posCit, posPrio As Integer
        Dim posIPC, posCPC As Integer
        Dim posPdfLink As Integer
        Dim posFamID As Integer
        Dim posfam As Integer

        Dim posCorpAbst As Integer
        Dim posCorpAbstAuth As Integer
        Dim posCorpAbstDate As Integer

        Dim posCmtDoc As Integer
        Dim posCmtDocStat As Integer
        Dim posCmtDocAuth As Integer
        Dim posCmtDocDate As Integer

        Dim posCmtFam As Integer
        Dim posCmtFamStat As Integer
        Dim posCmtFamAuth As Integer
        Dim posCmtFamDate As Integer

        Dim posCmtVal As Integer
        Dim posCmtValStat As Integer
        Dim posCmtValAuth As Integer
        Dim posCmtValDate As Integer

        ' colCnt counts every non-empty table column seen so far, whether it is shown or not. Only
        ' the additional-field positions depend on it.
        Dim colCnt As Integer = 0


        ' SubType is the number of corporate-abstract and comment columns that sit before the
        ' additional fields. It is summed only once, at the first additional field.
        Dim SubType As Integer = 0
        Dim edt As New EditCellValues
        Dim cell As New Cell
        Dim row As New Row
        ' Maps a position to its header cell. Each branch adds its cell only if the position is
        ' still free, so when two table columns claim the same position, the first one in table
        ' order keeps it.
        Dim inheaderDic As New Dictionary(Of Integer, Cell)
        ' The reset lets the first additional field of this pass compute SubType. Because
        ' InsertRow also adds to this counter, rows built earlier do not affect this header pass.
        addFldCnt = 0
        For Each dc In dt.Columns
            ' An empty column name gets no header and does not advance colCnt.
            If dc.ColumnName <> "" Then
                If dc.ColumnName = "DocNo" Then
                    ' DocNo always takes position 1, and no show flag hides it.
                    cell = edt.CreateTextCell(dc.ColumnName, 1, True)

                    inheaderDic.Add(1, cell)
                    ' The Opposition header has no table column of its own. It is added alongside
                    ' DocNo, and InsertRow computes its value from DocNo and Published instead of
                    ' reading a column named Opposition.
                    If ShowColumn.showCol.OppCol Then
                        posOppo = 7
                        cell = edt.CreateTextCell("Opposition", posOppo, True)
                        If Not inheaderDic.ContainsKey(posOppo) Then
                            inheaderDic.Add(posOppo, cell)
                        End If
                    End If

                ElseIf dc.ColumnName = "Images" Then

                    ' Images uses the fixed position 2. When it is hidden, the headers that follow
                    ' still move up into consecutive columns during the sort pass.
                    If ShowColumn.showCol.ImgCol Then
                        cell = edt.CreateTextCell(dc.ColumnName, 2, True)
                        If Not inheaderDic.ContainsKey(2) Then
                            inheaderDic.Add(2, cell)
                        End If
                    End If
                ElseIf dc.ColumnName = "Title" Then
                    If ShowColumn.showCol.TitleCol Then
                        posTitel = 3
                        cell = edt.CreateTextCell(dc.ColumnName, posTitel, True)
                        If Not inheaderDic.ContainsKey(posTitel) Then
                            inheaderDic.Add(3, cell)
                        End If
                    End If
                ElseIf dc.ColumnName = "Abstract" Then
                    If ShowColumn.showCol.AbstCol Then
                        posAbstrakt = 4
                        cell = edt.CreateTextCell(dc.ColumnName, posAbstrakt, True)
                        If Not inheaderDic.ContainsKey(posAbstrakt) Then
                            inheaderDic.Add(posAbstrakt, cell)
                        End If
                    End If


                ElseIf dc.ColumnName = "Filed" Then
                    If ShowColumn.showCol.FiledCol Then
                        posFiled = 5
                        cell = edt.CreateTextCell(dc.ColumnName, posFiled, True)
                        If Not inheaderDic.ContainsKey(posFiled) Then
                            inheaderDic.Add(posFiled, cell)
                        End If
                    End If
                ElseIf dc.ColumnName = "Published" Then
                    If ShowColumn.showCol.PubCol Then
                        posPubl = 6
                        cell = edt.CreateTextCell(dc.ColumnName, posPubl, True)
                        If Not inheaderDic.ContainsKey(posPubl) Then
                            inheaderDic.Add(posPubl, cell)
                        End If
                    End If


                ElseIf dc.ColumnName = "Applicant" Then
                    If ShowColumn.showCol.AppCol Then
                        posAppl = 8
                        cell = edt.CreateTextCell(dc.ColumnName, posAppl, True)
                        If Not inheaderDic.ContainsKey(posAppl) Then
                            inheaderDic.Add(posAppl, cell)
                        End If
                    End If

                ElseIf dc.ColumnName = "Inventor" Then
                    If ShowColumn.showCol.InvCol Then
                        posInvent = 9
                        cell = edt.CreateTextCell(dc.ColumnName, posInvent, True)
                        If Not inheaderDic.ContainsKey(posInvent) Then
                            inheaderDic.Add(posInvent, cell)
                        End If
                    End If

                ElseIf dc.ColumnName = "Legal Status" Then
                    If ShowColumn.showCol.LegalStatCol Then
                        posLegalStat = 10
                        cell = edt.CreateTextCell(dc.ColumnName, posLegalStat, True)
                        If Not inheaderDic.ContainsKey(posLegalStat) Then
                            inheaderDic.Add(posLegalStat, cell)
                        End If
                    End If
                ElseIf dc.ColumnName = "IPC" Then
                    If ShowColumn.showCol.IpcCol Then
                        posIPC = 11
                        cell = edt.CreateTextCell(dc.ColumnName, posIPC, True)
                        If Not inheaderDic.ContainsKey(posIPC) Then
                            inheaderDic.Add(posIPC, cell)
                        End If
                    End If
                ElseIf dc.ColumnName = "CPC" Then
                    If ShowColumn.showCol.CpcCol Then
                        posIPC = 12
                        cell = edt.CreateTextCell(dc.ColumnName, posIPC, True)
                        If Not inheaderDic.ContainsKey(posCPC) Then
                            inheaderDic.Add(posIPC, cell)
                        End If
                    End If
                ElseIf dc.ColumnName = "Segment" Then
                    If ShowColumn.showCol.SgtCol Then
                        posSgt = 13
                        cell = edt.CreateTextCell(dc.ColumnName, posSgt, True)
                        If Not inheaderDic.ContainsKey(posSgt) Then
                            inheaderDic.Add(posSgt, cell)
                        End If
                    End If
                ElseIf dc.ColumnName = "Priority Doc." Then
                    If ShowColumn.showCol.Prio Then
                        posPrio = 14
                        cell = edt.CreateTextCell(dc.ColumnName, posPrio, True)
                        If Not inheaderDic.ContainsKey(posPrio) Then
                            inheaderDic.Add(posPrio, cell)

                        End If
                    End If
                ElseIf dc.ColumnName = "Citation" Then
                    If ShowColumn.showCol.Citation Then
                        posCit = 15
                        cell = edt.CreateTextCell(dc.ColumnName, posCit, True)
                        If Not inheaderDic.ContainsKey(posCit) Then
                            inheaderDic.Add(posCit, cell)

                        End If
                    End If

                ElseIf dc.ColumnName = "PDF-Link" Then
                    If ShowColumn.showCol.PdfDocLink Then
                        posPdfLink = 16

                        cell = edt.CreateTextCell(dc.ColumnName, posPdfLink, True)
                        If Not inheaderDic.ContainsKey(pdfLinkPos) Then
                            inheaderDic.Add(posPdfLink, cell)

                        End If

                    End If

                ElseIf dc.ColumnName = "FamId" Then
                    If ShowColumn.showCol.FamIdCol Then
                        posFamID = 17

                        cell = edt.CreateTextCell(dc.ColumnName, posFamID, True)
                        If Not inheaderDic.ContainsKey(posFamID) Then
                            inheaderDic.Add(posFamID, cell)

                        End If
                    End If
                ElseIf dc.ColumnName = "Patent Family" Then
                    If ShowColumn.showCol.FamCol Then
                        posfam = 18

                        cell = edt.CreateTextCell(dc.ColumnName, posfam, True)
                        If Not inheaderDic.ContainsKey(posfam) Then
                            inheaderDic.Add(posfam, cell)

                        End If
                    End If

                ElseIf dc.ColumnName = "corp. Abstract" Then
                    ' The three corporate-abstract headers share the CorpAbstCol flag and take
                    ' positions 19 to 21. That is why the comment groups below start at 22 when
                    ' the flag is set.
                    If ShowColumn.showCol.CorpAbstCol Then
                        posCorpAbst = 19
                        cell = edt.CreateTextCell(dc.ColumnName, posCorpAbst, True)
                        If Not inheaderDic.ContainsKey(posCorpAbst) Then
                            inheaderDic.Add(posCorpAbst, cell)
                        End If

                    End If
                ElseIf dc.ColumnName = "corp. Abstract Author" Then
                    If ShowColumn.showCol.CorpAbstCol Then
                        posCorpAbstAuth = 20
                        cell = edt.CreateTextCell(dc.ColumnName, posCorpAbstAuth, True)
                        If Not inheaderDic.ContainsKey(posCorpAbstAuth) Then
                            inheaderDic.Add(posCorpAbstAuth, cell)
                        End If
                    End If
                ElseIf dc.ColumnName = "corp. Abstract Date" Then
                    If ShowColumn.showCol.CorpAbstCol Then
                        posCorpAbstDate = 21
                        cell = edt.CreateTextCell(dc.ColumnName, posCorpAbstDate, True)
                        If Not inheaderDic.ContainsKey(posCorpAbstDate) Then
                            inheaderDic.Add(posCorpAbstDate, cell)
                        End If
                    End If
                ElseIf dc.ColumnName = "last Document Comment" Then
                    ' The document, family and value comment groups each use four positions. These
                    ' start at 22 when the corporate-abstract columns are shown and at 19
                    ' otherwise, directly after the last occupied fixed position.
                    If ShowColumn.showCol.CmtDocCol Then

                        If ShowColumn.showCol.CorpAbstCol Then
                            posCmtDoc = 22
                        Else
                            posCmtDoc = 19
                        End If

                        cell = edt.CreateTextCell(dc.ColumnName, posCmtDoc, True)
                        If Not inheaderDic.ContainsKey(posCmtDoc) Then
                            inheaderDic.Add(posCmtDoc, cell)
                        End If

                    End If

                ElseIf dc.ColumnName = "last Document Comment Status" Then

                    If ShowColumn.showCol.CmtDocCol Then

                        If ShowColumn.showCol.CorpAbstCol Then
                            posCmtDocStat = 23
                        Else
                            posCmtDocStat = 20
                        End If
                        cell = edt.CreateTextCell(dc.ColumnName, posCmtDocStat, True)
                        If Not inheaderDic.ContainsKey(posCmtDocStat) Then
                            inheaderDic.Add(posCmtDocStat, cell)
                        End If
                    End If

                ElseIf dc.ColumnName = "Document Comment Author" Then
                    If ShowColumn.showCol.CmtDocCol Then

                        If ShowColumn.showCol.CorpAbstCol Then
                            posCmtDocAuth = 24
                        Else
                            posCmtDocAuth = 21
                        End If
                        cell = edt.CreateTextCell(dc.ColumnName, posCmtDocAuth, True)
                        If Not inheaderDic.ContainsKey(posCmtDocAuth) Then
                            inheaderDic.Add(posCmtDocAuth, cell)
                        End If
                    End If

                ElseIf dc.ColumnName = "Document Comment Date" Then
                    If ShowColumn.showCol.CmtDocCol Then

                        If ShowColumn.showCol.CorpAbstCol Then
                            posCmtDocDate = 25
                        Else
                            posCmtDocDate = 22
                        End If
                        cell = edt.CreateTextCell(dc.ColumnName, posCmtDocDate, True)
                        If Not inheaderDic.ContainsKey(posCmtDocDate) Then
                            inheaderDic.Add(posCmtDocDate, cell)
                        End If
                    End If

                ElseIf dc.ColumnName = "last Family Comment" Then
                    ' Family comments claim the same positions as document comments. With both
                    ' groups shown, each position goes to whichever group's column comes first in
                    ' the table, and the other header at that position is dropped.
                    If ShowColumn.showCol.CmtFamCol Then
                        If ShowColumn.showCol.CorpAbstCol Then
                            posCmtFam = 22
                        Else
                            posCmtFam = 19
                        End If
                        cell = edt.CreateTextCell(dc.ColumnName, posCmtFam, True)
                        If Not inheaderDic.ContainsKey(posCmtFam) Then
                            inheaderDic.Add(posCmtFam, cell)
                        End If
                    End If

                ElseIf dc.ColumnName = "last Family Comment Status" Then
                    If ShowColumn.showCol.CmtFamCol Then
                        If ShowColumn.showCol.CorpAbstCol Then
                            posCmtFamStat = 23
                        Else
                            posCmtFamStat = 20
                        End If
                        cell = edt.CreateTextCell(dc.ColumnName, posCmtFamStat, True)
                        If Not inheaderDic.ContainsKey(posCmtFamStat) Then
                            inheaderDic.Add(posCmtFamStat, cell)
                        End If
                    End If
                ElseIf dc.ColumnName = "Family Comment Author" Then
                    If ShowColumn.showCol.CmtFamCol Then
                        If ShowColumn.showCol.CorpAbstCol Then
                            posCmtFamAuth = 24
                        Else
                            posCmtFamAuth = 21
                        End If
                        cell = edt.CreateTextCell(dc.ColumnName, posCmtFamAuth, True)
                        If Not inheaderDic.ContainsKey(posCmtFamAuth) Then
                            inheaderDic.Add(posCmtFamAuth, cell)
                        End If
                    End If

                ElseIf dc.ColumnName = "Family Comment Date" Then
                    If ShowColumn.showCol.CmtFamCol Then
                        If ShowColumn.showCol.CorpAbstCol Then
                            posCmtFamDate = 25
                        Else
                            posCmtFamDate = 22
                        End If
                        cell = edt.CreateTextCell(dc.ColumnName, posCmtFamDate, True)
                        If Not inheaderDic.ContainsKey(posCmtFamDate) Then
                            inheaderDic.Add(posCmtFamDate, cell)
                        End If
                    End If

                ElseIf dc.ColumnName = "highest value Comment" Then
                    ' Value comments use the same 19-based or 22-based range again, under the same
                    ' first-in-table-order rule for shared positions.
                    If ShowColumn.showCol.CmtValCol Then
                        If ShowColumn.showCol.CorpAbstCol Then
                            posCmtVal = 22
                        Else
                            posCmtVal = 19
                        End If
                        cell = edt.CreateTextCell(dc.ColumnName, posCmtVal, True)
                        If Not inheaderDic.ContainsKey(posCmtVal) Then
                            inheaderDic.Add(posCmtVal, cell)
                        End If
                    End If

                ElseIf dc.ColumnName = "highest value Comment Status" Then
                    If ShowColumn.showCol.CmtValCol Then
                        If ShowColumn.showCol.CorpAbstCol Then
                            posCmtValStat = 23
                        Else
                            posCmtValStat = 20
                        End If
                        cell = edt.CreateTextCell(dc.ColumnName, posCmtValStat, True)
                        If Not inheaderDic.ContainsKey(posCmtValStat) Then
                            inheaderDic.Add(posCmtValStat, cell)
                        End If
                    End If
                ElseIf dc.ColumnName = "value Comment Author" Then
                    If ShowColumn.showCol.CmtValCol Then
                        If ShowColumn.showCol.CorpAbstCol Then
                            posCmtValAuth = 24
                        Else
                            posCmtValAuth = 21
                        End If
                        cell = edt.CreateTextCell(dc.ColumnName, posCmtValAuth, True)
                        If Not inheaderDic.ContainsKey(posCmtValAuth) Then
                            inheaderDic.Add(posCmtValAuth, cell)
                        End If
                    End If

                ElseIf dc.ColumnName = "value Comment Date" Then
                    If ShowColumn.showCol.CmtValCol Then
                        If ShowColumn.showCol.CorpAbstCol Then
                            posCmtValDate = 25
                        Else
                            posCmtValDate = 22
                        End If
                        cell = edt.CreateTextCell(dc.ColumnName, posCmtValDate, True)
                        If Not inheaderDic.ContainsKey(posCmtValDate) Then
                            inheaderDic.Add(posCmtValDate, cell)
                        End If
                    End If
                ElseIf addFldLst IsNot Nothing AndAlso edt.AddFldSelected(dc.ColumnName, addFldLst) Then
                    ' SubType adds 3 for the corporate-abstract columns and 4 for each shown
                    ' comment group. With all four flags set it is 3 + 4 + 4 + 4 = 15.
                    If addFldCnt = 0 Then
                        If ShowColumn.showCol.CorpAbstCol Then
                            SubType += 3
                        End If
                        If ShowColumn.showCol.CmtDocCol Then
                            SubType += 4
                        End If
                        If ShowColumn.showCol.CmtFamCol Then
                            SubType += 4
                        End If
                        If ShowColumn.showCol.CmtValCol Then
                            SubType += 4
                        End If
                    End If
                    ' An additional field's position is colCnt + 4 + SubType. For example, a
                    ' field that is the 20th non-empty table column (colCnt 19), with
                    ' corporate abstract and document comments shown (SubType 3 + 4), is ordered at
                    ' 19 + 4 + 7 = 30. Dictionary.Add throws on a repeated field Id, so each
                    ' Id can be registered only once per instance.
                    addFldPos.Add(edt.GetAddFld(dc.ColumnName, addFldLst).Id, colCnt + 4 + SubType)
                    ' The field is looked up again by name so that its Id can read back the
                    ' position just stored in addFldPos.
                    Dim ad As SipServerComm.AdditionalField = edt.GetAddFld(dc.ColumnName, addFldLst)
                    cell = edt.CreateTextCell(dc.ColumnName, addFldPos(ad.Id), True)
                    ' If a fixed header or an earlier additional field already holds this
                    ' position, the additional field gets no header and so no column in the data
                    ' rows.
                    If Not inheaderDic.ContainsKey(addFldPos(ad.Id)) Then
                        inheaderDic.Add(addFldPos(ad.Id), cell)
                    End If
                    ' Raising the counter stops later additional fields from adding to SubType
                    ' again, so all of them share the same offset.
                    addFldCnt += 1
                End If
                ' colCnt advances for every non-empty column, including hidden and unmatched ones,
                ' so an additional field's position follows its place in the table rather than the
                ' number of shown columns.
                colCnt += 1

            End If
        Next
        ' Header cells are emitted in ascending position order, each in the next column, and
        ' m_columnNameList is filled in that same order. CreateContentRow walks that list and
        ' puts its cells in the next column too, so content cells line up with the headers.
        Dim sortedPos As List(Of Integer) = (inheaderDic.Keys).ToList
        sortedPos.Sort()
        ' The outer loop follows ascending positions and the inner loop finds the matching key, so
        ' the output order is the sorted order, whatever order the table columns arrived in.
        For Each i As Integer In sortedPos
            For Each key As Integer In inheaderDic.Keys

                If i.Equals(key) Then
                    ' The header text becomes the name that CreateContentRow looks up in each
                    ' DataRow, so it is the table's column name for every header except
                    ' Opposition, which InsertRow recognizes by that name.
                    m_columnNameList.Add(inheaderDic(key).CellValue.InnerText)
                    ' The reference comes from the 1-based count of names emitted so far, so gaps
                    ' between positions disappear. For example, with Images hidden, Title at
                    ' position 3 becomes the second column.
                    inheaderDic(key).CellReference = edt.GetColumnName(m_columnNameList.Count)

                    row.Append(inheaderDic(key))
                    ' LegalStatePos and pdfLinkPos take the same 1-based count, so they match the
                    ' column numbers that m_colIdx reaches in InsertRow for these names.
                    If inheaderDic(key).CellValue.InnerText = "Legal Status" Then
                        LegalStatePos = m_columnNameList.Count
                    End If
                    If inheaderDic(key).CellValue.InnerText = "PDF-Link" Then
                        pdfLinkPos = m_columnNameList.Count
                    End If
                End If
            Next
        Next

        Dim run2 As Run = New Run()
        Dim bold2 As Bold = New Bold()
        run2.Append(bold2)

        Return (row)
    End Function

End Class
