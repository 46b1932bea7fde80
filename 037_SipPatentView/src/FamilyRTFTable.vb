' Builds an RTF string that lays out a patent family as a text table. The table has one header
' row, then one row per member sorted by the chosen column, and the active document's row is
' marked. CreateRTF loads column visibility from server options. MakeColumns then decides the
' column set and records it in mShownCols, and AddHeaderRow and AddBodyRows add cells in that same
' order, so the three must stay in step. CreateTableText renders the result with tab stops sized
' from each column's longest plain text, padding cells with spaces instead of using RTF table
' rows.
Imports System.Windows.Forms
Imports SipServerComm
Imports IxsaLix.Data.RTF
Imports IxsaLix.Diagnostics

Public Class FamilyRTFTable
    ''' <summary>
    ''' Total width in twips, used only to share out the width of the additional field columns in
    ''' MakeColumns.
    ''' </summary>
    Private Const TABLE_WIDTH As Integer = 11000

    ''' <summary>
    ''' Ids of the columns after the document column, in display order, rebuilt on each CreateRTF.
    ''' Column.LS stands for the combined LS/PDF/Link cell, followed by the built-in columns and
    ''' then additional field ids.
    ''' </summary>
    Private mShownCols As List(Of Long)
    ''' <summary>
    ''' Each entry of this server option list maps a column key (Val1) to a visibility flag (Val2
    ''' &gt; 0).
    ''' </summary>
    Private opt As New SipServerComm.ServerOptionList(GlobMain.Glob.ServerOptions, "PatViewColVisibleList")
    ''' <summary>
    ''' Loaded only by CreateRTF. The instance ColumnVisible iterates it, so it needs CreateRTF to
    ''' have run first.
    ''' </summary>
    Private optLst() As ServerOptionList.SvrOpt = Nothing

    ''' <summary>
    ''' Returns the whole RTF text. It returns an empty string when the family is empty, when the
    ''' active id is absent, or when any step throws; a thrown error is reported first.
    ''' </summary>
    Public Function CreateRTF(ByVal actDocId As Long, _
    ByVal patLst As Dictionary(Of Long, SipServerComm.SipPatentMember), _
    ByVal sortId As Integer, _
    ByVal order As SortOrder) As String
        Try
            If patLst.Count = 0 Or Not patLst.ContainsKey(actDocId) Then Return ""
            ' Reloaded on every call so a change to the visibility options shows up on the next
            ' render.
            optLst = opt.GetOptionList

            Dim actPat As SipServerComm.SipPatentMember
            Dim rtfDoc As New Document
            Dim rtfTab As New Table
            ' Decided once for the whole family so every row and the header reserve the same icon
            ' slot, keeping the columns lined up.
            Dim showIcon As Boolean = FamilyHasIcon(patLst)

            actPat = patLst(actDocId)
            ' Reset before MakeColumns refills it. Without the reset, ids from the previous call
            ' would duplicate columns.
            mShownCols = New List(Of Long)

            rtfTab.Align = Table.Alignment.Center

            ' Order matters: MakeColumns fills mShownCols, which the header and body rows read.
            ' Field columns come from the active member's field list, not from each member's.
            MakeColumns(rtfTab, actPat.AddFldList)
            AddHeaderRow(rtfTab, actPat.AddFldList, showIcon, sortId, order)
            AddBodyRows(actDocId, rtfDoc, rtfTab, patLst, showIcon, sortId, order)

            Return CreateTableText(rtfDoc, rtfTab, showIcon)
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
            Return ""
        End Try

    End Function

    Private Sub AddBodyRows(ByVal actDocId As Long, _
    ByVal rtfDoc As Document, _
    ByVal rtfTab As Table, _
    ByVal patLst As Dictionary(Of Long, SipPatentMember), _
    ByVal showIcon As Boolean, _
    ByVal sortId As Integer, _
    ByVal order As SortOrder)
        Dim sortPatLst() As SipPatentMember

        ' Sorting works on a copied array, so patLst keeps its own order.
        sortPatLst = FamilySorter.Sort(patLst, sortId, order)
        For i As Integer = 0 To sortPatLst.Length - 1
            AddBodyRow(actDocId, rtfDoc, rtfTab, sortPatLst(i), showIcon)
        Next
    End Sub

    ''' <summary>
    ''' Cells follow the column order set by MakeColumns: name cell, optional combined LS/PDF/Link
    ''' cell, application number, published and filed dates, then one cell per shown additional
    ''' field.
    ''' </summary>
    Private Sub AddBodyRow(ByVal actDocId As Long, ByVal rtfDoc As Document, ByVal rtfTab As Table, ByVal pat As SipPatentMember, ByVal showIcon As Boolean)
        Dim row As New Table.Row
        ' Always an image: either a white-backed copy of the member's comment icon or a blank
        ' 20x20 bitmap, so it can be added whenever showIcon is set even if this member has no
        ' icon.
        Dim icon As Drawing.Image = GetDocStatImage(pat)
        Dim isAct As Boolean = (pat.DocId = actDocId)
        Dim cValLst As New List(Of IxsaLix.Data.RTF.Element), cValLst2 As New List(Of IxsaLix.Data.RTF.Element)

        cValLst.Add(New Image(GetMemStatImage(pat)))
        cValLst.Add(New Text(" "))
        If showIcon Then
            cValLst.Add(New Image(icon))
            cValLst.Add(New Text(" "))
        End If

        ' The name is wrapped in colour markers that GetCellTextSize strips when measuring. isAct
        ' passes to the Text element whether this is the active document.
        cValLst.Add(New Text("\##clrB1##" & pat.FullName & "\##clrB0##", isAct))

        row.Cells.Add(New Table.Cell(cValLst.ToArray))

        ' The three status items share one cell, and five-space gaps are added only when another
        ' item follows. For example, with LS and Link visible but not PDF, the cell holds the LS
        ' image, a gap, then the link image.
        If ColumnVisible(Column.LS) Then
            cValLst2.Add(New Image(GlobMain.Glob.GetLSImage(pat.LegalStatus)))
            If ColumnVisible(Column.PDF) Or ColumnVisible(Column.Lnk) Then
                cValLst2.Add(New Text("     "))
            End If
        End If
        If ColumnVisible(Column.PDF) Then
            cValLst2.Add(New Image(My.Resources.Resources.PDF_20))
            If ColumnVisible(Column.Lnk) Then
                cValLst2.Add(New Text("     "))
            End If
        End If
        If ColumnVisible(Column.Lnk) Then
            ' A full file icon when the member has document links, a light one otherwise.
            If pat.HasDocLinks Then
                cValLst2.Add(New Image(My.Resources.Resources.File_20))
            Else
                cValLst2.Add(New Image(My.Resources.Resources.File_Light_20))
            End If
        End If
        If ColumnVisible(Column.LS) Or ColumnVisible(Column.PDF) Or ColumnVisible(Column.Lnk) Then
            row.Cells.Add(New Table.Cell(cValLst2.ToArray))
        End If

        If ColumnVisible(Column.AppNo) Then
            row.Cells.Add(New Table.Cell(pat.AppNo))
        End If
        If ColumnVisible(Column.Pub) Then
            ' Dates are always ten characters, e.g. 2001-05-03.
            row.Cells.Add(New Table.Cell(pat.Published.ToString("yyyy-MM-dd")))
        End If
        If ColumnVisible(Column.Filed) Then
            row.Cells.Add(New Table.Cell(pat.Filed.ToString("yyyy-MM-dd")))
        End If

        ' Every shown field gets a cell, even for a member whose AddFldList lacks the id. A
        ' missing value yields an empty cell.
        For Each fldId As Integer In mShownCols
            ' mShownCols also holds the built-in column ids added by MakeColumns. Those cells were
            ' already added above, so they are skipped here.
            If Not (fldId = Column.LS Or fldId = Column.AppNo Or fldId = Column.Pub Or fldId = Column.Filed) Then
                row.Cells.Add(New Table.Cell(New Text(GetFieldValue(pat.DocId, fldId, pat.AddFldData))))
            End If
        Next

        rtfTab.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' Shared, so it needs no instance. Returns true as soon as one member's top-ranked comment
    ''' status carries an icon.
    ''' </summary>
    Public Shared Function FamilyHasIcon(ByVal patLst As Dictionary(Of Long, SipServerComm.SipPatentMember)) As Boolean
        For Each pat As SipServerComm.SipPatentMember In patLst.Values
            Dim icon As Drawing.Image = Nothing
            If GetDocStatImage(pat, icon) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Not-relevant wins over read, so a member flagged both shows NotRel_13. With neither flag the
    ''' member shows Unread_13.
    ''' </summary>
    Private Function GetMemStatImage(ByVal p As SipServerComm.SipPatentMember) As Drawing.Image
        If (p.Status And SipServerComm.SipPatentMember.MemberStatus.notrelevant) = SipServerComm.SipPatentMember.MemberStatus.notrelevant Then
            Return My.Resources.NotRel_13
        ElseIf (p.Status And SipServerComm.SipPatentMember.MemberStatus.read) = SipServerComm.SipPatentMember.MemberStatus.read Then
            Return My.Resources.Read_13
        Else
            Return My.Resources.Unread_13
        End If
    End Function

    ''' <summary>
    ''' Draws the member's icon onto a white bitmap of the same size, so transparent pixels come out
    ''' white. The icon is cloned before drawing, and the clone and the Graphics are disposed once
    ''' the copy exists.
    ''' </summary>
    Private Shared Function GetDocStatImage(ByVal p As SipServerComm.SipPatentMember) As Drawing.Image
        Dim icon As Drawing.Image = Nothing, outImg As Drawing.Image = Nothing

        If GetDocStatImage(p, icon) Then
            Dim clonedIcon As Drawing.Image = icon.Clone
            Dim bmp As New Drawing.Bitmap(clonedIcon.Width, clonedIcon.Height)
            Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
            g.Clear(Drawing.Color.White)
            g.DrawImage(clonedIcon, 0, 0)
            g.Dispose()
            clonedIcon.Dispose()
            outImg = bmp
        Else
            ' Blank 20x20 placeholder, the same size as the header's icon slot.
            outImg = New Drawing.Bitmap(20, 20)
        End If

        Return outImg
    End Function

    ''' <summary>
    ''' Among the member's comments whose StatId is known in DocCmtStatList, picks the status with
    ''' the highest Value; on a tie the first one seen is kept. The result reports only whether that
    ''' top status has an icon. For example, with values 2 (icon) and 5 (no icon), outImg ends as
    ''' Nothing and the result is False in either iteration order.
    ''' </summary>
    Private Shared Function GetDocStatImage(ByVal p As SipServerComm.SipPatentMember, _
    ByRef outImg As Drawing.Image) As Boolean
        ' Starting at Long.MinValue lets the first known status always win.
        Dim maxImgValue As Long = Long.MinValue

        GetDocStatImage = False
        For Each cmt As DocumentComment In p.DocCmtCmtList.Values
            If p.DocCmtStatList.ContainsKey(cmt.StatId) Then
                If maxImgValue < p.DocCmtStatList(cmt.StatId).Value Then
                    maxImgValue = p.DocCmtStatList(cmt.StatId).Value
                    outImg = p.DocCmtStatList(cmt.StatId).Icon
                    GetDocStatImage = Not outImg Is Nothing
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns an empty string when no entry matches, so a member lacking the field gets an empty
    ''' cell.
    ''' </summary>
    Private Function GetFieldValue(ByVal docId As Long, ByVal fldId As Long, ByVal fldValues As AdditionalFieldDataList) As String
        Dim outFld As AdditionalFieldData = Nothing
        GetFieldValue = ""
        If GetFieldData(docId, fldId, fldValues, outFld) Then
            Return outFld.Value
        End If
    End Function

    ''' <summary>
    ''' Matches on both document id and field id, since the list may hold entries for other
    ''' documents. The first match wins.
    ''' </summary>
    Private Function GetFieldData(ByVal docId As Long, ByVal fldId As Long, ByVal fldValues As AdditionalFieldDataList, ByRef outFld As AdditionalFieldData) As Boolean
        GetFieldData = False
        For Each fld As AdditionalFieldData In fldValues
            If fld.DocId = docId And fld.FldId = fldId Then
                outFld = fld
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Header cells follow the same order and count as AddBodyRow so the tab columns line up. The
    ''' sorted column gets a direction arrow and every other sortable column gets a disabled arrow.
    ''' </summary>
    Private Sub AddHeaderRow(ByVal rtfTab As Table, ByVal fldLst As SipServerComm.AdditionalFieldList, ByVal showIcon As Boolean, ByVal sortId As Integer, ByVal order As SortOrder)
        Dim row As New Table.Row
        Dim cValLst As New List(Of Element)
        ' Ascending shows SortArrowD; any other order shows SortArrowU.
        Dim icoU As Drawing.Image = IIf(order = Windows.Forms.SortOrder.Ascending, My.Resources.SortArrowD, My.Resources.SortArrowU)
        Dim icoX As Drawing.Image = My.Resources.SortArrowDisabled
        Dim cValLst2 As New List(Of Element)

        ' Blank bitmaps take the place of the status and comment icons, so the header text starts
        ' where the member names do.
        cValLst.Add(New Image(New Drawing.Bitmap(20, 20)))  'comment status

        If showIcon Then
            cValLst.Add(New Image(New Drawing.Bitmap(20, 20)))  'comment icon
            cValLst.Add(New Text(" "))  'comment icon
        End If

        cValLst.Add(GetHeaderText("Document:"))
        If sortId = Column.Doc Then
            cValLst.Add(New Image(icoU))
        Else
            cValLst.Add(New Image(icoX))
        End If
        row.Cells.Add(New Table.Cell(cValLst.ToArray))

        If ColumnVisible(Column.LS) Then
            cValLst2.Add(GetHeaderText("LS:"))
            ' Only LS in the combined cell is sortable; PDF and Link get no arrow. Gaps here are
            ' three spaces, against five in body rows.
            cValLst2.Add(IIf(sortId = Column.LS, New Image(icoU), New Image(icoX)))
            If ColumnVisible(Column.PDF) Or ColumnVisible(Column.Lnk) Then
                cValLst2.Add(New Text("   "))
            End If
        End If
        If ColumnVisible(Column.PDF) Then
            cValLst2.Add(GetHeaderText("PDF:"))
            If ColumnVisible(Column.Lnk) Then
                cValLst2.Add(New Text("   "))
            End If

        End If
        If ColumnVisible(Column.Lnk) Then
            cValLst2.Add(GetHeaderText("Link:"))
        End If
        If ColumnVisible(Column.LS) Or ColumnVisible(Column.PDF) Or ColumnVisible(Column.Lnk) Then
            row.Cells.Add(New Table.Cell(cValLst2.ToArray))
        End If

        If ColumnVisible(Column.AppNo) Then
            If sortId = Column.AppNo Then
                row.Cells.Add(New Table.Cell({New Text("App No:"), New Image(icoU)}))
            Else
                row.Cells.Add(New Table.Cell({New Text("App No:"), New Image(icoX)}))
            End If
        End If
        If ColumnVisible(Column.Pub) Then
            If sortId = Column.Pub Then
                row.Cells.Add(New Table.Cell({GetHeaderText("Published:"), New Image(icoU)}))
            Else
                row.Cells.Add(New Table.Cell({GetHeaderText("Published:"), New Image(icoX)}))
            End If
        End If

        If ColumnVisible(Column.Filed) Then
            If sortId = Column.Filed Then
                row.Cells.Add(New Table.Cell({GetHeaderText("Filed:"), New Image(icoU)}))
            Else
                row.Cells.Add(New Table.Cell({GetHeaderText("Filed:"), New Image(icoX)}))
            End If
        End If

        ' Labels come from the active member's field list, the same list MakeColumns took the
        ' field ids from. Ids the list does not contain get no header cell.
        For Each fldId As Integer In mShownCols
            If fldLst.ContainsKey(fldId) Then
                Dim cVal As New List(Of Element)

                cVal.Add(GetHeaderText(fldLst(fldId).Name & ":"))
                If fldId = sortId Then
                    cVal.Add(New Image(icoU))
                Else
                    cVal.Add(New Image(icoX))
                End If
                row.Cells.Add(New Table.Cell(cVal.ToArray))
            End If
        Next
        rtfTab.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' Header labels are set plain, neither bold nor underlined.
    ''' </summary>
    Private Function GetHeaderText(ByVal inText As String) As Text
        GetHeaderText = New Text(inText)
        GetHeaderText.Bold = False
        GetHeaderText.Unterlined = False
    End Function

    ''' <summary>
    ''' Adds table columns and records their ids in mShownCols in display order; AddHeaderRow,
    ''' AddBodyRow and CreateTableText rely on that order. Any of LS, PDF or Link yields one shared
    ''' column, recorded as Column.LS.
    ''' </summary>
    Private Sub MakeColumns(ByVal rtfTab As Table, ByVal fldLst As SipServerComm.AdditionalFieldList)
        Dim col10 As New Table.Column(2000)
        Dim col2x As New Table.Column(2000)
        Dim col35 As New Table.Column(2000)
        Dim col40 As New Table.Column(2000)
        Dim col50 As New Table.Column(2000)

        rtfTab.Columns.Add(col10)
        If ColumnVisible(Column.LS) Or ColumnVisible(Column.PDF) Or ColumnVisible(Column.Lnk) Then
            rtfTab.Columns.Add(col2x)
            mShownCols.Add(Column.LS)
        End If
        If ColumnVisible(Column.AppNo) Then rtfTab.Columns.Add(col35) : mShownCols.Add(Column.AppNo)
        If ColumnVisible(Column.Pub) Then rtfTab.Columns.Add(col40) : mShownCols.Add(Column.Pub)
        If ColumnVisible(Column.Filed) Then rtfTab.Columns.Add(col50) : mShownCols.Add(Column.Filed)

        If fldLst.Count > 0 Then
            ' Width is shared over all additional fields, visible or not. With 11000 total, 2000
            ' for the document column and 2000 for the published column, three fields get
            ' CInt(7000 / 3) = 2333 each. The Count > 0 guard avoids dividing by zero.
            Dim fldWidth As Integer = CInt((TABLE_WIDTH - col10.Width - col40.Width) / fldLst.Count)
            Dim idx As Integer = 2

            For Each fld As AdditionalField In fldLst.Values
                ' A field is hidden only when an option says so; ids without an option default to
                ' visible.
                If ColumnVisible(fld.Id) Then
                    idx = idx + 1
                    mShownCols.Add(fld.Id)
                    rtfTab.Columns.Add(New Table.Column(fldWidth))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The header holds a Verdana font table, the document's colour table, 9 pt text (\fs18) and
    ''' 300-twip line spacing, then one tab stop per column boundary, with each row written as one
    ''' tab-separated line.
    ''' </summary>
    Private Function CreateTableText(ByVal rtfDoc As Document, ByVal rtfTab As Table, ByVal showIcon As Boolean) As String
        Dim maxCellSze As Dictionary(Of Long, Long) = GetMaxCellsSize(rtfTab), x As Integer
        Dim sb As New System.Text.StringBuilder, img As New Drawing.Bitmap(1, 1)
        Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(img)
        ' Twips per screen pixel come from the display DPI, e.g. 1440 / 96 = 15 at 96 DPI. The 1x1
        ' bitmap only provides a Graphics to read the DPI from.
        Dim dpiX As Integer = g.DpiX, twipsPerPixel As Integer = 1440 / dpiX

        g.Dispose()
        img.Dispose()
        sb.Append("{\rtf1\ansi\ansicpg1252\deff0{\fonttbl{\f0\fnil\fcharset0 Verdana;}}" & rtfDoc.ColorTable.RTF & "\fs18\sl300")

        ' Each tab stop sits 9 pixels per character of the column's longest text, plus 3
        ' characters, after the previous one. For example, a 10-character column at 96 DPI adds 9
        ' * 13 * 15 = 1755 twips. With showIcon, the first stop moves 20 pixels further right for
        ' the icon slot.
        x = IIf(showIcon, 20 * twipsPerPixel, 0)
        For i As Long = 1 To rtfTab.Columns.Count - 1
            x = x + ((9 * (maxCellSze(i) + 3)) * twipsPerPixel)
            sb.Append("\tx" & x.ToString)
        Next
        ' Rows, columns and cells are indexed from 1, here and in GetMaxCellsSize.
        For r As Long = 1 To rtfTab.Rows.Count
            Dim sText As String
            Dim sRtf As String
            For c As Long = 1 To rtfTab.Columns.Count
                sText = GetCellText(rtfTab.Rows(r).Cells(c))

                sRtf = rtfTab.Rows(r).Cells(c).RTF
                If c > 1 Then sb.Append("\tab ")

                ' The combined LS/PDF/Link cell is written as it is, without space padding.
                If c = 2 And mShownCols.Contains(Column.LS) Then
                    sb.Append(sRtf)
                Else
                    sb.Append(AccumulateText(sText, sRtf, maxCellSze(c)))
                End If
            Next
            sb.Append("\line")
            ' After the header line, a 5 pt paragraph with 1-twip spacing separates the header
            ' from the body, then the normal size and spacing are restored.
            If r = 1 Then sb.Append("\fs10\sl1\par\fs18\sl300")
        Next
        sb.Append("}")

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Pads a cell's RTF with spaces until its plain text reaches the column's longest length. For
    ''' example, 7 characters in a 10-character column get 3 spaces; text at or over the length is
    ''' returned unchanged.
    ''' </summary>
    Private Function AccumulateText(ByVal inText As String, ByVal inRTF As String, ByVal tSize As Integer) As String
        If inText.Length < tSize Then
            Return inRTF & StrDup(tSize - inText.Length, " ")
        Else
            Return inRTF
        End If
    End Function

    ''' <summary>
    ''' Maps each column number to the length of its longest cell text over all rows, header
    ''' included; rows lacking that cell are skipped. If an error occurs, it is reported and the
    ''' partly filled map is returned.
    ''' </summary>
    Private Function GetMaxCellsSize(ByVal rtfTab As Table) As Dictionary(Of Long, Long)
        Dim res As New Dictionary(Of Long, Long)
        Try
            For c As Long = 1 To rtfTab.Columns.Count
                Dim s As Long

                If Not res.ContainsKey(c) Then res.Add(c, 0)

                For r As Long = 1 To rtfTab.Rows.Count
                    If rtfTab.Rows(r).Cells.ContainsKey(c) Then
                        s = GetCellTextSize(rtfTab.Rows(r).Cells(c))
                        If res(c) < s Then res(c) = s
                    End If
                Next
            Next
        Catch ex As Exception
            ErrorReporting.ReportError(ex)
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Joins only the Text elements of a cell. Images add nothing, so image width does not count
    ''' toward padding.
    ''' </summary>
    Private Function GetCellText(ByVal c As Table.Cell) As String
        Dim res As String = ""
        For Each e As IxsaLix.Data.RTF.Element In c.Elements.Values
            If TypeOf e Is IxsaLix.Data.RTF.Text Then
                res = res & DirectCast(e, IxsaLix.Data.RTF.Text).Text
            End If
        Next
        Return res
    End Function

    ''' <summary>
    ''' Measures like GetCellText but drops the colour markers and keeps only the text before the
    ''' first line feed or carriage return, so a multi-line value is sized by its first line.
    ''' </summary>
    Private Function GetCellTextSize(ByVal c As Table.Cell) As Long
        Dim res As String = ""

        For Each e As IxsaLix.Data.RTF.Element In c.Elements.Values
            If TypeOf e Is IxsaLix.Data.RTF.Text Then
                res = res & DirectCast(e, IxsaLix.Data.RTF.Text).Text
            End If
            res = res.Replace("\##clrB1##", "").Replace("\##clrB0##", "")
            res = res.Replace("\##clrGRAY1##", "").Replace("\##clrGRAY0##", "")
            If res.Contains(vbLf) Then
                res = res.Substring(0, res.IndexOf(vbLf))
                Exit For
            ElseIf res.Contains(vbCr) Then
                res = res.Substring(0, res.IndexOf(vbCr))
                Exit For
            End If
        Next
        Return res.Length
    End Function

    Public Function ColumnVisible(ByVal colKey As Integer) As Boolean
        Return ColumnVisible(optLst, colKey)
    End Function

    ''' <summary>
    ''' Columns default to visible. An option whose Val1 matches the key sets visibility to Val2
    ''' &gt; 0, and when several options match, the last one decides.
    ''' </summary>
    Public Shared Function ColumnVisible(ByVal inOptLst() As ServerOptionList.SvrOpt, ByVal colKey As Integer) As Boolean
        Dim res As Boolean = True

        For Each v As ServerOptionList.SvrOpt In inOptLst
            If v.Val1 = colKey Then res = (v.Val2 > 0)
        Next
        Return res
    End Function
End Class
