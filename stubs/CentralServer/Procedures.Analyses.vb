' Stands in for the central message server (the maker's, absent): the top lists and the analyses per year (141, 142, 138,
' 139, 152), counted from the documents file over the members of the request's result set (ResultSet: svrTabId, memId;
' only the selected ones where useSelMem), as families or, where memBased, as members. Per year: every year from startYear
' to endYear, zero counts included, by the date the request's DateType names (filed, priority, else published). The
' user's applicant groups (action 1) are those that the applicant-group requests (146) answer; the country ids are those
' of the CountryCode table in Const.db beside the program (011's).
Imports IxsaLix.Data.XML

Partial Public Class Procedures

    ''' <summary>
    ''' A member of the result set: its ids, country and the year that it counts in.
    ''' </summary>
    Private Class AnlMember
        Public MemId, DocId, FamId As Long, CC As String, Year As Integer
    End Class

    ''' <summary>
    ''' A class that members are counted in (applicant, group, IPC or CPC class, segment) and its documents.
    ''' </summary>
    Private Class AnlClass
        Public Id As Long, Name As String = "", Path As String = ""
        Public DocIds As New HashSet(Of Long)
    End Class

    ''' <summary>
    ''' The answer to a request of this group, or Nothing for a request of another.
    ''' </summary>
    Private Function AnswerAnalyses(ByVal procNo As Long, ByVal xml As String) As String
        If Array.IndexOf(New Long() {138, 139, 141, 142, 152}, procNo) < 0 Then Return Nothing
        Dim req As New Manager(xml)
        If Not req.IsValid OrElse Not req.SetTable("par") Then Return "<RN/>"
        Dim svrTabId As Long = req.ValNum("svrtabid"), usrId As Long = req.ValNum("usrid"), action As Long = req.ValNum("action")
        Dim memBased As Boolean = req.ValBool("memBased"), maxCnt As Long = If(procNo = 152, req.ValNum("range"), req.ValNum("maxCnt"))
        Dim actionId As Long = req.ValNum("actionId"), sgtId As Long = req.ValNum("sgtId"), useYears As Boolean = req.ValBool("useYears")
        Dim startYear As Integer = CInt(req.ValNum("startYear")), endYear As Integer = CInt(req.ValNum("endYear"))
        Dim years() As Integer = If(endYear > 0, Enumerable.Range(startYear, Math.Max(0, endYear - startYear + 1)).ToArray(), New Integer() {})
        Dim mems As List(Of AnlMember) = AnlMembers(req, svrTabId)
        If years.Length > 0 Then mems = mems.Where(Function(m) years.Contains(m.Year)).ToList()
        Dim cnt As Func(Of AnlClass, Integer, Integer) = Function(c, y) AnlCount(mems.Where(Function(m) (c Is Nothing OrElse c.DocIds.Contains(m.DocId)) AndAlso (y = 0 OrElse m.Year = y)), memBased)
        Dim perYear As Func(Of String, Func(Of AnlClass, Integer, String), AnlClass, String) =
            Function(tag, row, c) "<" & tag & ">" & String.Concat(years.Select(Function(y) row(c, y))) & "</" & tag & ">"

        Select Case procNo
            Case 141
                ' action 0 the applicants, 1 the user's applicant groups: id, name, count, total
                Dim cls As Dictionary(Of Long, AnlClass) = If(action = 1, AnlGroups(usrId, svrTabId), AnlClasses("Applicant", "auId", "ass"))
                Return "<RN><topapp>" & String.Concat(AnlTop(cls, cnt, maxCnt).Select(Function(c) "<topapp>" &
                    AnlTags("atid", c.Id, "nme", c.Name, "cnt", cnt(c, 0), "maxcnt", cnt(Nothing, 0)) & "</topapp>")) & "</topapp></RN>"
            Case 142
                ' the chosen applicants (or groups) per year: name, id, year, count
                Dim cls As Dictionary(Of Long, AnlClass) = If(action = 1, AnlGroups(usrId, svrTabId), AnlClasses("Applicant", "auId", "ass"))
                Dim sb As New Text.StringBuilder("<RN>")
                If req.SetTable("selApp") Then
                    While Not req.EOF
                        If cls.ContainsKey(req.ValNum("atid")) Then sb.Append(perYear("app", Function(c, y) "<y>" & AnlTags("nme", c.Name, "atid", c.Id, "year", y, "cnt", cnt(c, y)) & "</y>", cls(req.ValNum("atid"))))
                        req.MoveNext()
                    End While
                End If
                Return sb.Append("</RN>").ToString
            Case 138
                ' by country (actionId 1): one "years" a year, each with every country of the result set: id, count
                If actionId <> 1 Then Return "<RN/>"
                Dim ccIds As Dictionary(Of String, Long) = CountryIds()
                Dim ccs As IEnumerable(Of AnlClass) = mems.Select(Function(m) m.CC).Distinct().Where(Function(c) ccIds.ContainsKey(c)).OrderBy(Function(c) ccIds(c)).Select(
                    Function(c) New AnlClass With {.Id = ccIds(c), .DocIds = New HashSet(Of Long)(mems.Where(Function(m) m.CC = c).Select(Function(m) m.DocId))}).ToList()
                Return "<RN>" & String.Concat(years.Select(Function(y) "<years>" & String.Concat(ccs.Select(Function(c) "<cc>" & AnlTags("id", c.Id, "cnt", cnt(c, y)) & "</cc>")) & "</years>")) & "</RN>"
            Case 139
                ' the segment sgtId and the segments under it (by their paths), per year: name, id, year, count
                Dim segs As Dictionary(Of Long, AnlClass) = AnlClasses("Segment", "sgtId", "sgtTxt")
                If Not useYears OrElse Not segs.ContainsKey(sgtId) Then Return "<RN/>"
                Dim p As String = If(segs(sgtId).Path = "", segs(sgtId).Name, segs(sgtId).Path)
                Return "<RN>" & String.Concat(segs.Values.Where(Function(c) c.Id = sgtId OrElse (c.Path.StartsWith(p) AndAlso c.Path.Length > p.Length AndAlso Not Char.IsLetterOrDigit(c.Path(p.Length)))).Select(
                    Function(c) perYear("topSegm", Function(s, y) "<s>" & AnlTags("n", s.Name, "id", s.Id, "y", y, "c", cnt(s, y)) & "</s>", c))) & "</RN>"
            Case Else
                ' 152: action 0 IPC, 1 CPC as topcls: id, count, total; 2 IPC, 3 CPC per year, one element a class: id,
                ' count, year. Class 0, the documents without a class, stands in the CPC list and always in the per-year
                ' reply, whose chart takes its years from class 0.
                Dim cls As Dictionary(Of Long, AnlClass) = AnlClasses(If(action Mod 2 = 0, "IPC", "CPC"), "itId", "")
                If action > 0 Then cls(0) = New AnlClass With {.DocIds = New HashSet(Of Long)(mems.Select(Function(m) m.DocId).Where(Function(d) Not cls.Values.Any(Function(c) c.DocIds.Contains(d))))}
                Dim top As List(Of AnlClass) = AnlTop(cls, cnt, maxCnt)
                If action >= 2 AndAlso Not top.Contains(cls(0)) Then top.Add(cls(0))
                If action >= 2 Then Return "<RN>" & String.Concat(top.Select(Function(c) perYear("cls", Function(k, y) "<y>" & AnlTags("id", k.Id, "cnt", cnt(k, y), "year", y) & "</y>", c))) & "</RN>"
                Dim res As New Manager()
                res.AddTable("topcls")
                For Each f As String In New String() {"clsid", "cnt", "maxcnt"}
                    res.AddField(f)
                Next
                For Each c As AnlClass In top
                    res.AddNew()
                    res.ValNum("clsid") = c.Id
                    res.ValNum("cnt") = cnt(c, 0)
                    res.ValNum("maxcnt") = cnt(Nothing, 0)
                Next
                Return res.Source
        End Select
    End Function

    ''' <summary>
    ''' The members of the result set svrTabId (those of the request's selMem where useSelMem), with the year of the date that
    ''' the request's DateType names.
    ''' </summary>
    Private Function AnlMembers(ByVal req As Manager, ByVal svrTabId As Long) As List(Of AnlMember)
        Dim sel As HashSet(Of Long) = Nothing
        If req.ValBool("useSelMem") Then sel = New HashSet(Of Long)(AnlRows(req, "selMem", "memId").Select(Function(r) CLng(Val(r(0)))))
        Dim dte As String = "pubDat"
        If req.SetTable("DateType") AndAlso req.ValBool("isFiled") Then dte = "filed"
        If req.SetTable("DateType") AndAlso req.ValBool("isPrio") Then dte = "priofiled"
        Dim docs As New Manager(Documents.Source)
        Dim inSet As HashSet(Of Long) = ResultSetMembers(docs, svrTabId)
        Dim prio As Dictionary(Of String, String) = AnlRows(docs, "Biblio", "docId", "priofiled").GroupBy(Function(r) r(0)).ToDictionary(Function(g) g.Key, Function(g) g.First()(1))
        Dim lst As New List(Of AnlMember)
        For Each r As String() In AnlRows(docs, "Family", "memId", "docId", "famId", "cc", dte)
            Dim d As String = If(dte = "priofiled", If(prio.ContainsKey(r(1)), prio(r(1)), ""), r(4))
            If inSet.Contains(CLng(Val(r(0)))) AndAlso (sel Is Nothing OrElse sel.Contains(CLng(Val(r(0))))) Then
                lst.Add(New AnlMember With {.MemId = CLng(Val(r(0))), .DocId = CLng(Val(r(1))), .FamId = CLng(Val(r(2))), .CC = r(3), .Year = CInt(Val(Left(d, 4)))})
            End If
        Next
        Return lst
    End Function

    ''' <summary>
    ''' The values of the fields in each row of a table; none when the table is missing.
    ''' </summary>
    Private Shared Function AnlRows(ByVal x As Manager, ByVal table As String, ByVal ParamArray fields() As String) As List(Of String())
        Dim lst As New List(Of String())
        If x.IsValid AndAlso x.SetTable(table) Then
            While Not x.EOF
                lst.Add(Array.ConvertAll(fields, Function(f) x.ValStr(f)))
                x.MoveNext()
            End While
        End If
        Return lst
    End Function

    ''' <summary>
    ''' The classes of a table of the documents file by their id field, named by the first row's nameField, with their
    ''' documents (and the segment path).
    ''' </summary>
    Private Function AnlClasses(ByVal table As String, ByVal idField As String, ByVal nameField As String) As Dictionary(Of Long, AnlClass)
        Dim cls As New Dictionary(Of Long, AnlClass)
        For Each r As String() In AnlRows(New Manager(Documents.Source), table, "docId", idField, nameField, "sgtPath")
            Dim id As Long = CLng(Val(r(1)))
            If Not cls.ContainsKey(id) Then cls(id) = New AnlClass With {.Id = id, .Name = r(2), .Path = r(3)}
            cls(id).DocIds.Add(CLng(Val(r(0))))
        Next
        Return cls
    End Function

    ''' <summary>
    ''' The user's applicant groups (146 action 15: groups) with the documents of their applicants (action 16 on the
    ''' result set: relations of atid, the applicant's auId, to agid).
    ''' </summary>
    Private Function AnlGroups(ByVal usrId As Long, ByVal svrTabId As Long) As Dictionary(Of Long, AnlClass)
        Dim apps As Dictionary(Of Long, AnlClass) = AnlClasses("Applicant", "auId", "ass")
        Dim info As Func(Of Integer, String) = Function(a) "<SipRoot SipVersion=""1""><info TabVersion=""1""><Row><action>" & a & "</action><usrid>" & usrId & "</usrid><svrtabid>" & svrTabId & "</svrtabid></Row></info></SipRoot>"
        Dim grps As Dictionary(Of Long, AnlClass) = AnlRows(New Manager(AnswerUserData(146, info(15), usrId)), "groups", "id", "name").ToDictionary(
            Function(r) CLng(Val(r(0))), Function(r) New AnlClass With {.Id = CLng(Val(r(0))), .Name = r(1)})
        For Each r As String() In AnlRows(New Manager(AnswerUserData(146, info(16), usrId)), "relations", "atid", "agid")
            If grps.ContainsKey(CLng(Val(r(1)))) AndAlso apps.ContainsKey(CLng(Val(r(0)))) Then grps(CLng(Val(r(1)))).DocIds.UnionWith(apps(CLng(Val(r(0)))).DocIds)
        Next
        Return grps
    End Function

    ''' <summary>
    ''' The classes with members, most first, at most maxCnt of them when maxCnt is positive.
    ''' </summary>
    Private Shared Function AnlTop(ByVal cls As Dictionary(Of Long, AnlClass), ByVal cnt As Func(Of AnlClass, Integer, Integer), ByVal maxCnt As Long) As List(Of AnlClass)
        Dim top As IEnumerable(Of AnlClass) = cls.Values.Where(Function(c) cnt(c, 0) > 0).OrderByDescending(Function(c) cnt(c, 0))
        Return If(maxCnt > 0, top.Take(CInt(maxCnt)), top).ToList()
    End Function

    Private Shared Function AnlCount(ByVal mems As IEnumerable(Of AnlMember), ByVal memBased As Boolean) As Integer
        Return If(memBased, mems.Select(Function(m) m.MemId), mems.Select(Function(m) m.FamId)).Distinct().Count()
    End Function

    ''' <summary>
    ''' The elements name, value, name, value ... in turn.
    ''' </summary>
    Private Shared Function AnlTags(ByVal ParamArray nameVal() As Object) As String
        Dim sb As New Text.StringBuilder
        For i As Integer = 0 To nameVal.Length - 1 Step 2
            sb.Append("<" & CStr(nameVal(i)) & ">" & Security.SecurityElement.Escape(CStr(nameVal(i + 1))) & "</" & CStr(nameVal(i)) & ">")
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Country code to id, from the CountryCode table of Const.db beside the program.
    ''' </summary>
    Private Shared Function CountryIds() As Dictionary(Of String, Long)
        Dim ids As New Dictionary(Of String, Long)
        Dim c As New IxsaLix.Data.Database.Connector
        If Not c.Connect(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Const.db"), True) Then Return ids
        Dim rs As IxsaLix.Data.Database.RecordSet = c.GetRecordSet("Select ccId, cc from CountryCode")
        While rs IsNot Nothing AndAlso rs.ReadNext
            ids(rs.ValStr("cc")) = rs.ValNum("ccId")
        End While
        c.Close()
        Return ids
    End Function

End Class
