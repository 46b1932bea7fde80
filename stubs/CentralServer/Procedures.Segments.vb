' Stands in for the central message server (the maker's, absent): the segment tree (50), its
' changes (add or move 55, details 75, delete 161), and InAdmin's users, groups and permissions
' (61, 66, 68, 69, 110, 111) with its user lookup (20) and registration (67). It keeps one tree,
' the tree id 0 that every login gets, in memory while it runs: its top segment, the segments sent,
' the groups with their users and rights, the network's users (who join at the login and leave by
' 67), and each user's own folder. A user gets the public segments on which one of
' his groups has a right (on the segment or a parent), their parents as missing segments, and his
' folder; InAdmin's tree request (without misspar) gets all public segments. The first user who
' asks for the tree's administration (61) becomes the member of its administrators' group, which
' holds the admin right on the top segment.
Imports IxsaLix.Data.XML

Partial Public Class Procedures

    Private Class Sgt
        Public ParId As Long, Owner As Long, Txt As String = "", Dsc As String = "", Cmt As String = ""
    End Class

    Private Class Grp
        Public Name As String = "", Owner As Long
        Public Users As New HashSet(Of Long)
        Public Pms As New Dictionary(Of Long, Long()) ' segment id to {pms, viewer}
    End Class

    Private Const TopParId As Long = 100000001
    Private Const TopId As Long = 100000002
    Private lastId As Long = TopId
    Private ReadOnly sgts As New Dictionary(Of Long, Sgt) From {{TopId, New Sgt With {.ParId = TopParId, .Txt = "Public"}}}
    Private ReadOnly grps As New Dictionary(Of Long, Grp)

    ''' <summary>
    ''' The answer to a request of this group, or Nothing for a request of another.
    ''' </summary>
    Private Function AnswerSegments(ByVal procNo As Long, ByVal xml As String, ByVal usrId As Long) As String
        Dim req As New Manager(xml)
        If Not req.IsValid OrElse Not req.SetTable("info") Then Return Nothing
        If usrId = 0 Then usrId = req.ValNum("usrid")
        Dim res As New Manager(req.XMLVersion)
        SyncLock sgts
            Select Case procNo
                Case 50 : Tree(res, usrId, Not req.ValBool("misspar"))
                Case 55 : AddOrMove(req, res)
                Case 75
                    If req.ValNum("procid") <> 2 Then Return Nothing
                    req.SetTable("sgt")
                    If req.ValNum("dtlchg") = 1 AndAlso sgts.ContainsKey(req.ValNum("sgtid")) Then
                        With sgts(req.ValNum("sgtid")) : .Txt = req.ValStr("title") : .Cmt = req.ValStr("cmt") : .Dsc = req.ValStr("dsc") : End With
                    End If
                    AddRows(res, "result", "return", {New Object() {"ok"}})
                Case 161 : Delete(req.ValNum("sgtid"))
                Case 61 : Admin(res, usrId)
                Case 66, 68, 69, 110, 111 : Group(procNo, req, res, usrId)
                Case 20 : AddRows(res, "result", "usrid,usrnme,nme,prenme,email", KnownUser(req))
                Case 67 : SetNetworkUsers(req)
                Case Else : Return Nothing
            End Select
        End SyncLock
        Return res.Source
    End Function

    ''' <summary>
    ''' The segments the user may see in "sgt" with his right, their other parents in "missSgt";
    ''' without misspar (InAdmin's request) all segments of the tree in "sgt".
    ''' </summary>
    Private Sub Tree(ByVal res As Manager, ByVal usrId As Long, ByVal all As Boolean)
        If usrId <> 0 AndAlso Not sgts.Values.Any(Function(s) s.Owner = usrId) Then sgts(NewId()) = New Sgt With {.Owner = usrId}
        Dim shown As New Dictionary(Of Long, Long), missing As New List(Of Long)
        For Each kv In sgts
            Dim pms As Long = 0, viewer As Long = 0
            If kv.Value.Owner <> 0 Then
                If kv.Value.Owner = usrId Then shown(kv.Key) = If(kv.Value.ParId = 0, -101, 4)
                Continue For
            End If
            For Each g As Grp In grps.Values.Where(Function(x) x.Users.Contains(usrId))
                Dim id As Long = kv.Key, v() As Long = Nothing
                While sgts.ContainsKey(id)
                    If g.Pms.TryGetValue(id, v) Then pms = Math.Max(pms, v(0)) : viewer = Math.Max(viewer, v(1))
                    id = sgts(id).ParId
                End While
            Next
            If pms > 0 OrElse viewer > 0 OrElse all Then shown(kv.Key) = pms
        Next
        For Each id As Long In shown.Keys
            Dim parId As Long = sgts(id).ParId
            While sgts.ContainsKey(parId) AndAlso Not shown.ContainsKey(parId) AndAlso Not missing.Contains(parId)
                missing.Add(parId)
                parId = sgts(parId).ParId
            End While
        Next
        Const flds As String = "id,parid,pms,txt,dsc,cmt,famcnt"
        AddRows(res, "sgt", flds, shown.Select(Function(kv) New Object() {kv.Key, sgts(kv.Key).ParId, kv.Value, sgts(kv.Key).Txt, sgts(kv.Key).Dsc, sgts(kv.Key).Cmt, 0}))
        AddRows(res, "missSgt", flds, missing.Select(Function(id) New Object() {id, sgts(id).ParId, 0, sgts(id).Txt, sgts(id).Dsc, sgts(id).Cmt, 0}))
    End Sub

    ''' <summary>
    ''' Id 1234 asks for a new segment under parid (answered with its id); another id moves and
    ''' renames that segment.
    ''' </summary>
    Private Sub AddOrMove(ByVal req As Manager, ByVal res As Manager)
        req.SetTable("newsgt")
        Dim id As Long = req.ValNum("id"), parId As Long = req.ValNum("parid")
        If Not sgts.ContainsKey(parId) Then Return
        If id = 1234 Then
            id = NewId()
            sgts(id) = New Sgt
            res.AddTable("newsgt")
            res.AddField("newid")
            res.AddField("newparid")
            res.AddNew()
            res.ValNum("newid") = id
            res.ValNum("newparid") = parId
        End If
        If Not sgts.ContainsKey(id) Then Return
        With sgts(id) : .ParId = parId : .Owner = sgts(parId).Owner : .Txt = req.ValStr("txt") : .Dsc = req.ValStr("dsc") : .Cmt = req.ValStr("cmt") : End With
    End Sub

    ''' <summary>
    ''' Removes the segment, the segments below it and the rights on them.
    ''' </summary>
    Private Sub Delete(ByVal sgtId As Long)
        Dim gone As New HashSet(Of Long) From {sgtId}
        Dim cnt As Integer = 0
        Do While cnt <> gone.Count
            cnt = gone.Count
            gone.UnionWith(sgts.Where(Function(kv) gone.Contains(kv.Value.ParId)).Select(Function(kv) kv.Key).ToList)
        Loop
        For Each id As Long In gone
            sgts.Remove(id)
            For Each g As Grp In grps.Values
                g.Pms.Remove(id)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The tree's users (usr), groups (inusrgrp), their users (inusrgrprel) and rights (insgtpms).
    ''' </summary>
    Private Sub Admin(ByVal res As Manager, ByVal usrId As Long)
        If grps.Count = 0 AndAlso usrId <> 0 Then
            Dim adm As New Grp With {.Name = "Administrators", .Owner = usrId}
            adm.Users.Add(usrId)
            adm.Pms(TopId) = New Long() {8, 0}
            grps(NewId()) = adm
        End If
        SyncLock networkUsers
            AddRows(res, "usr", "usrid,usrnme,nme,prenme,email", networkUsers.Select(Function(u) New Object() {u.Key, u.Value, u.Value, "", ""}))
        End SyncLock
        AddRows(res, "inusrgrp", "usrgrpid,grpterm,owner", grps.Select(Function(g) New Object() {g.Key, g.Value.Name, g.Value.Owner}))
        AddRows(res, "inusrgrprel", "usrgrpid,usrid", grps.SelectMany(Function(g) g.Value.Users.Select(Function(u) New Object() {g.Key, u})))
        AddRows(res, "insgtpms", "sgtid,usrgrpid,pms,viewer", grps.SelectMany(Function(g) g.Value.Pms.Select(Function(p) New Object() {p.Key, g.Key, p.Value(0), p.Value(1)})))
    End Sub

    ''' <summary>
    ''' A group's right on a segment (66), a new or dropped group (68), users put into or taken out
    ''' of a group (69), a group's copy (110) and new name (111).
    ''' </summary>
    Private Sub Group(ByVal procNo As Long, ByVal req As Manager, ByVal res As Manager, ByVal usrId As Long)
        Dim isDrop As Boolean = req.ValBool("isdrop"), infoGrpId As Long = req.ValNum("grpid")
        req.SetTable("value")
        Dim g As Grp = Nothing
        grps.TryGetValue(If(procNo = 69, infoGrpId, req.ValNum("grpid")), g)
        Select Case procNo
            Case 66 : If g IsNot Nothing Then g.Pms(req.ValNum("sgtid")) = New Long() {req.ValNum("pms"), req.ValNum("viewer")}
            Case 68
                If isDrop Then
                    grps.Remove(req.ValNum("grpid"))
                Else
                    Dim id As Long = NewId()
                    grps(id) = New Grp With {.Name = req.ValStr("grpterm"), .Owner = usrId}
                    AddRows(res, "result", "grpid", {New Object() {id}})
                End If
            Case 69
                While g IsNot Nothing AndAlso Not req.EOF
                    If isDrop Then g.Users.Remove(req.ValNum("usrid")) Else g.Users.Add(req.ValNum("usrid"))
                    req.MoveNext()
                End While
            Case 110
                If g IsNot Nothing Then
                    Dim cpy As New Grp With {.Name = req.ValStr("newname"), .Owner = usrId}
                    cpy.Users.UnionWith(g.Users)
                    For Each p In g.Pms
                        cpy.Pms(p.Key) = CType(p.Value.Clone, Long())
                    Next
                    grps(NewId()) = cpy
                End If
            Case 111 : If g IsNot Nothing Then g.Name = req.ValStr("newname")
        End Select
    End Sub

    ''' <summary>
    ''' The user that the lookup's name (rstusrnme usrnme) gives among those who logged in, as a row.
    ''' </summary>
    Private Function KnownUser(ByVal req As Manager) As IEnumerable(Of Object())
        req.SetTable("rstusrnme")
        Dim id As Long = UserId(req.ValStr("usrnme")), name As String = Nothing
        SyncLock networkUsers
            If Not knownUsers.TryGetValue(id, name) Then Return {}
        End SyncLock
        Return {New Object() {id, name, name, "", ""}}
    End Function

    ''' <summary>
    ''' The users of the value rows (usrid) put into the network users, or with isdrop taken out of
    ''' them and of every group.
    ''' </summary>
    Private Sub SetNetworkUsers(ByVal req As Manager)
        Dim isDrop As Boolean = req.ValBool("isdrop")
        req.SetTable("value")
        SyncLock networkUsers
            While Not req.EOF
                Dim id As Long = req.ValNum("usrid"), name As String = Nothing
                If isDrop Then
                    networkUsers.Remove(id)
                    For Each g As Grp In grps.Values
                        g.Users.Remove(id)
                    Next
                ElseIf knownUsers.TryGetValue(id, name) Then
                    networkUsers(id) = name
                End If
                req.MoveNext()
            End While
        End SyncLock
    End Sub

    Private Function NewId() As Long
        lastId += 1
        Return lastId
    End Function

    ''' <summary>
    ''' A table with the fields flds (comma list) and one row a value list, in the fields' order.
    ''' </summary>
    Private Shared Sub AddRows(ByVal res As Manager, ByVal tab As String, ByVal flds As String, ByVal rows As IEnumerable(Of Object()))
        AddRows(res, tab, flds.Split(","c), rows)
    End Sub

End Class
