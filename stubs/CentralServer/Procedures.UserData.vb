' Stands in for the central message server (the maker's, absent): the applicant groups (146) and their rights (10001, 10002).
' The groups are kept while the stand-in runs: owner, name, applicants (auId) and the rights of users
' and networks on them. A user sees his own groups and those his rights let him read. The applicants
' of a result set come from the documents file (ResultSet, Family, Applicant): one term an applicant
' (atid = auId), its families in the result set (rcnt) and in the file (cnt).
Imports IxsaLix.Data.XML

Partial Public Class Procedures

    Private Const UserAss As Long = 146

    Private Class AssGroup
        Public Owner As Long
        Public Name As String
        Public ReadOnly Auids As New List(Of Long)
        ' Rights (read 1, write 4, admin 64) by user id and by network id.
        Public ReadOnly UsrPms As New Dictionary(Of Long, Long)
        Public ReadOnly TreePms As New Dictionary(Of Long, Long)
    End Class

    Private ReadOnly assGroups As New Dictionary(Of Long, AssGroup)
    Private lastAgid As Long = 0

    ''' <summary>
    ''' The answer to a request of this group, or Nothing for a request of another.
    ''' </summary>
    Private Function AnswerUserData(ByVal procNo As Long, ByVal xml As String, ByVal usrId As Long) As String
        Dim req As New Manager(xml)
        If procNo <> UserAss OrElse Not req.IsValid OrElse Not req.SetTable("info") Then Return Nothing
        Dim res As New Manager()
        Dim agid As Long = req.ValNum("agid")
        Dim g As AssGroup = Nothing
        SyncLock assGroups
            assGroups.TryGetValue(agid, g)
            Select Case req.ValNum("action")
                Case 15 ' the groups
                    AddRows(res, "groups", {"id", "name", "pms"}, Visible(usrId).Select(Function(v) New Object() {v.Key, v.Value.Name, PublicFlag(v.Value)}))
                Case 16 ' the applicants of the result set and their groups
                    Dim terms = Applicants(req.ValNum("svrtabid")).Where(Function(a) CInt(a.Value(2)) > 0).OrderByDescending(Function(a) CInt(a.Value(2)))
                    AddRows(res, "Terms", {"atid", "name", "cnt", "rcnt"}, terms.Select(Function(a) New Object() {a.Key, a.Value(0), a.Value(1), a.Value(2)}))
                    AddRows(res, "relations", {"atid", "agid"}, Relations(usrId, 0))
                Case 17 ' a term's applicants and their groups
                    Dim names = Applicants(0)
                    Dim atid As Long = req.ValNum("atid")
                    AddRows(res, "Ass", {"auid", "assa"}, names.Where(Function(a) a.Key = atid).Select(Function(a) New Object() {a.Key, a.Value(0)}))
                    AddRows(res, "relations", {"auid", "agid"}, Relations(usrId, atid))
                Case 2 ' a group's applicants
                    Dim names = Applicants(0)
                    If g IsNot Nothing Then AddRows(res, "assunis", {"auid", "ass"}, g.Auids.Select(Function(a) New Object() {a, AssName(names, a)}))
                Case 3 ' a new group; the network's rights on it as the dialog set them
                    lastAgid += 1
                    g = New AssGroup With {.Owner = usrId, .Name = req.ValStr("grpNme")}
                    assGroups(lastAgid) = g
                    SetPms(g.TreePms, TreeOf(usrId), req.ValNum("netpms"))
                    AddRows(res, "assgroup", {"id", "status"}, {New Object() {lastAgid, "CREATED"}})
                Case 6, 7 ' applicants (assrel auid) or terms (assterm atid) added
                    For Each id As Long In ListIds(req, If(req.ValNum("action") = 6, "assrel", "assterm"), If(req.ValNum("action") = 6, "auid", "atid"))
                        If g IsNot Nothing AndAlso Not g.Auids.Contains(id) Then g.Auids.Add(id)
                    Next
                    AddRows(res, "status", {"status"}, {New Object() {If(g Is Nothing, "NOT FOUND", "OK")}})
                Case 18 ' applicants removed
                    Dim gone As HashSet(Of Long) = ListIds(req, "ass", "auid")
                    If g IsNot Nothing Then g.Auids.RemoveAll(Function(a) gone.Contains(a))
                    AddRows(res, "status", {"status"}, {New Object() {If(g Is Nothing, "NOT FOUND", "REMOVED")}})
                Case 10 ' renamed, with the network's rights
                    req.SetTable("RenameG")
                    If assGroups.TryGetValue(req.ValNum("agid"), g) Then
                        g.Name = req.ValStr("newName")
                        SetPms(g.TreePms, TreeOf(g.Owner), req.ValNum("netwPms"))
                    End If
                    AddRows(res, "status", {"status"}, {New Object() {If(g Is Nothing, "NOT FOUND", "RENAMED")}})
                Case 4 ' deleted
                    req.SetTable("assgroup")
                    Dim found As Boolean = assGroups.Remove(req.ValNum("id"))
                    AddRows(res, "assgroup", {"id", "status"}, {New Object() {req.ValNum("id"), If(found, "DELETED", "NOT FOUND")}})
                Case 19 ' the groups whose name or applicants hold the search text, with those applicants
                    Dim names = Applicants(0)
                    Dim srch As String = req.ValStr("search").ToLower
                    Dim grps As New List(Of Object()), assa As New List(Of Object())
                    For Each v As KeyValuePair(Of Long, AssGroup) In Visible(usrId)
                        Dim byName As Boolean = v.Value.Name.ToLower.Contains(srch)
                        Dim hits As List(Of Long) = v.Value.Auids.Where(Function(a) byName OrElse AssName(names, a).ToLower.Contains(srch)).ToList
                        If Not byName AndAlso hits.Count = 0 Then Continue For
                        grps.Add(New Object() {v.Key, v.Value.Name, PublicFlag(v.Value)})
                        assa.AddRange(hits.Select(Function(a) New Object() {v.Key, a, AssName(names, a)}))
                    Next
                    AddRows(res, "groups", {"id", "name", "pms"}, grps)
                    AddRows(res, "assa", {"agid", "auid", "assa"}, assa)
                Case 10001 ' the rights on group id: the users known here, their networks and the rights given
                    assGroups.TryGetValue(req.ValNum("id"), g)
                    SyncLock networkUsers
                        AddRows(res, "tree", {"treeid", "name"}, {New Object() {NetworkTree, "Network " & NetworkTree}})
                        AddRows(res, "user", {"usrid", "name"}, networkUsers.Select(Function(u) New Object() {u.Key, u.Value}))
                        AddRows(res, "treerel", {"treeid", "usrid"}, networkUsers.Select(Function(u) New Object() {NetworkTree, u.Key}))
                    End SyncLock
                    If g IsNot Nothing Then
                        AddRows(res, "treepms", {"treeid", "pms"}, g.TreePms.Select(Function(p) New Object() {p.Key, p.Value}))
                        AddRows(res, "usrpms", {"usrid", "pms"}, g.UsrPms.Select(Function(p) New Object() {p.Key, p.Value}))
                    End If
                Case 10002 ' rights given on group id
                    assGroups.TryGetValue(req.ValNum("id"), g)
                    For Each t As String() In {New String() {"treepms", "treeid"}, New String() {"usrpms", "usrid"}}
                        If Not req.SetTable(t(0)) Then Continue For
                        Dim rows As New List(Of Object())
                        While Not req.EOF
                            If g IsNot Nothing Then SetPms(If(t(0) = "treepms", g.TreePms, g.UsrPms), req.ValNum(t(1)), req.ValNum("newpms"))
                            rows.Add(New Object() {req.ValNum(t(1)), If(g Is Nothing, "NOT FOUND", "OK")})
                            req.MoveNext()
                        End While
                        AddRows(res, t(0), {t(1), "status"}, rows)
                    Next
                Case Else
                    Return Nothing
            End Select
        End SyncLock
        Return res.Source
    End Function

    ''' <summary>
    ''' The groups that usrId owns or may read (his own right or his network's), by id.
    ''' </summary>
    Private Function Visible(ByVal usrId As Long) As IEnumerable(Of KeyValuePair(Of Long, AssGroup))
        Dim tree As Long = TreeOf(usrId)
        Return assGroups.Where(Function(v) v.Value.Owner = usrId OrElse
            ((If(v.Value.UsrPms.ContainsKey(usrId), v.Value.UsrPms(usrId), 0) Or If(v.Value.TreePms.ContainsKey(tree), v.Value.TreePms(tree), 0)) And 1) <> 0).ToList
    End Function

    ''' <summary>
    ''' The (applicant, group) pairs of the groups usrId sees; of one applicant if auid is not 0.
    ''' </summary>
    Private Function Relations(ByVal usrId As Long, ByVal auid As Long) As IEnumerable(Of Object())
        Return Visible(usrId).SelectMany(Function(v) v.Value.Auids.Where(Function(a) auid = 0 OrElse a = auid).Select(Function(a) New Object() {a, v.Key}))
    End Function

    ''' <summary>
    ''' 1 (public) when the network may read the group.
    ''' </summary>
    Private Shared Function PublicFlag(ByVal g As AssGroup) As Integer
        Return If(g.TreePms.Values.Any(Function(p) (p And 1) <> 0), 1, 0)
    End Function

    Private Shared Function AssName(ByVal names As Dictionary(Of Long, Object()), ByVal auid As Long) As String
        Return If(names.ContainsKey(auid), CStr(names(auid)(0)), "")
    End Function

    Private Function TreeOf(ByVal usrId As Long) As Long
        SyncLock networkUsers
            Return If(networkUsers.ContainsKey(usrId), NetworkTree, 0)
        End SyncLock
    End Function

    Private Shared Sub SetPms(ByVal pms As Dictionary(Of Long, Long), ByVal id As Long, ByVal value As Long)
        If value = 0 Then pms.Remove(id) Else pms(id) = value
    End Sub

    ''' <summary>
    ''' The applicants of the documents file by auId: {name, families in all, families in result set
    ''' svrTabId}.
    ''' </summary>
    Private Function Applicants(ByVal svrTabId As Long) As Dictionary(Of Long, Object())
        Dim docs As New Manager(Documents.Source)
        Dim members As HashSet(Of Long) = ResultSetMembers(docs, svrTabId)
        Dim famOf As New Dictionary(Of Long, Long)
        Dim inSet As New HashSet(Of Long)
        If docs.SetTable("Family") Then
            While Not docs.EOF
                famOf(docs.ValNum("docId")) = docs.ValNum("famId")
                If members.Contains(docs.ValNum("memId")) Then inSet.Add(docs.ValNum("docId"))
                docs.MoveNext()
            End While
        End If
        Dim fams As New Dictionary(Of Long, HashSet(Of Long)())
        Dim res As New Dictionary(Of Long, Object())
        If docs.SetTable("Applicant") Then
            While Not docs.EOF
                Dim auid As Long = docs.ValNum("auId"), docId As Long = docs.ValNum("docId")
                If Not res.ContainsKey(auid) Then
                    res(auid) = New Object() {docs.ValStr("ass"), 0, 0}
                    fams(auid) = {New HashSet(Of Long), New HashSet(Of Long)}
                End If
                If famOf.ContainsKey(docId) Then
                    fams(auid)(0).Add(famOf(docId))
                    If inSet.Contains(docId) Then fams(auid)(1).Add(famOf(docId))
                End If
                res(auid)(1) = fams(auid)(0).Count
                res(auid)(2) = fams(auid)(1).Count
                docs.MoveNext()
            End While
        End If
        Return res
    End Function

    ''' <summary>
    ''' A table of the fields with a row for each array of values (a date as the client reads dates).
    ''' </summary>
    Private Shared Sub AddRows(ByVal res As Manager, ByVal table As String, ByVal fields() As String, ByVal rows As IEnumerable(Of Object()))
        res.AddTable(table)
        For Each f As String In fields
            res.AddField(f)
        Next
        For Each r As Object() In rows.ToList
            res.AddNew()
            For i As Integer = 0 To fields.Length - 1
                If TypeOf r(i) Is Date Then res.ValDate(fields(i)) = CDate(r(i)) Else res.Value(fields(i)) = CStr(r(i))
            Next
        Next
    End Sub

End Class
