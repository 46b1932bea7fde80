' Stands in for the central message server (the maker's, absent): the user's network info (159), the families of members
' (129 and 159, as the family chart and 005 ask them) and the document links (135).
' Every user logged in belongs to one network, the tree NetworkTree; the links are kept while the stand-in runs.
Imports IxsaLix.Data.XML

Partial Public Class Procedures

    Private Const SBODocumentLink As Long = 135
    Private Const SipServerObject As Long = 159
    Private Const SBOGetNetworkInfo As Long = 129
    ' The network (tree) of every user; 4 is the tree that the user server's config template names.
    Public Const NetworkTree As Long = 4

    ' Id to name of the network's users (who join at the login) and of every user logged in while the
    ' stand-in runs; the document links (id, docid, crusr, lmodusr, crtme, lmodtme, title, dest, info).
    Private ReadOnly networkUsers As New Dictionary(Of Long, String)
    Private ReadOnly knownUsers As New Dictionary(Of Long, String)
    Private ReadOnly links As New List(Of Object())
    Private lastLinkId As Integer = 0

    ''' <summary>
    ''' The tree of the user name, who joins the network at the login.
    ''' </summary>
    Private Function UserTree(ByVal name As String) As Long
        SyncLock networkUsers
            networkUsers(UserId(name)) = name
            knownUsers(UserId(name)) = name
        End SyncLock
        Return NetworkTree
    End Function

    ''' <summary>
    ''' The answer to a request of this group, or Nothing for a request of another.
    ''' </summary>
    Private Function AnswerNetwork(ByVal procNo As Long, ByVal xml As String, ByVal usrId As Long) As String
        Dim req As New Manager(xml)
        If (procNo <> SipServerObject AndAlso procNo <> SBODocumentLink AndAlso procNo <> SBOGetNetworkInfo) OrElse Not req.SetTable("info") Then Return Nothing
        Dim action As Long = req.ValNum("action")
        Dim res As New Manager()
        SyncLock networkUsers
            If procNo = SipServerObject AndAlso action = 1 Then
                NetworkInfo(req, usrId, res)
            ElseIf procNo <> SBODocumentLink Then
                FamilyMembers(req, res)
            ElseIf action = 2 Then
                AddLinks(res, links.Where(Function(l) CLng(l(1)) = req.ValNum("docid")))
            ElseIf action = 3 Then
                lastLinkId += 1
                links.Add(New Object() {lastLinkId, CInt(req.ValNum("docid")), usrId, usrId, Date.Now, Date.Now, req.ValStr("title"), req.ValStr("href"), req.ValStr("info")})
                AddLinks(res, {links.Last})
            ElseIf action = 4 OrElse action = 5 Then
                Dim link() As Object = links.FirstOrDefault(Function(l) CLng(l(0)) = req.ValNum("linkid"))
                If link IsNot Nothing AndAlso action = 5 Then links.Remove(link)
                If link IsNot Nothing AndAlso action = 4 Then
                    link(3) = usrId : link(5) = Date.Now : link(6) = req.ValStr("title") : link(7) = req.ValStr("href") : link(8) = req.ValStr("info")
                    AddLinks(res, {link})
                End If
            End If
        End SyncLock
        Return res.Source
    End Function

    ''' <summary>
    ''' The members of the network (its users, InUsrTree and Usr, as 005 stores them) that the
    ''' request's treeid names, or the tree of the user named (or logged in) when it names none.
    ''' </summary>
    Private Sub NetworkInfo(ByVal req As Manager, ByVal usrId As Long, ByVal res As Manager)
        Dim tree As Long = req.ValNum("treeid")
        If tree = 0 AndAlso (networkUsers.ContainsKey(UserId(req.ValStr("usrnme"))) OrElse networkUsers.ContainsKey(usrId)) Then tree = NetworkTree
        Dim members As IEnumerable(Of Long) = If(tree = NetworkTree, networkUsers.Keys.ToList, New List(Of Long))
        AddRows(res, "InUsrTree", {"usrid", "treeid", "issuperadmin"}, members.Select(Function(id) New Object() {id, tree, If(SuperAdmins.Contains(id), 1, 0)}))
        AddRows(res, "Usr", {"usrid", "usrnme", "nme", "prenme", "email"}, members.Select(Function(id) New Object() {id, networkUsers(id), networkUsers(id), "", ""}))
    End Sub

    ''' <summary>
    ''' The members of the documents file's families (Family) that hold the documents (doclst),
    ''' members (memlst) or families (famlst) of the request.
    ''' </summary>
    Private Sub FamilyMembers(ByVal req As Manager, ByVal res As Manager)
        Dim idField As String = "famId", ids As New HashSet(Of Long), famIds As New HashSet(Of Long)
        For Each lst As String() In {New String() {"doclst", "docId"}, New String() {"memlst", "memId"}, New String() {"famlst", "famId"}}
            If req.SetTable(lst(0)) Then
                idField = lst(1)
                While Not req.EOF
                    ids.Add(req.ValNum(idField))
                    req.MoveNext()
                End While
            End If
        Next
        Dim docs As New Manager(Documents.Source)
        Dim rows As New List(Of Object())
        For pass As Integer = 1 To 2
            If docs.SetTable("Family") Then
                While Not docs.EOF
                    If pass = 1 AndAlso ids.Contains(docs.ValNum(idField)) Then famIds.Add(docs.ValNum("famId"))
                    If pass = 2 AndAlso famIds.Contains(docs.ValNum("famId")) Then rows.Add(New Object() {docs.ValNum("docId"), docs.ValNum("memId"), docs.ValNum("famId"), docs.ValStr("cc"), docs.ValStr("docNo"), docs.ValStr("kd")})
                    docs.MoveNext()
                End While
            End If
        Next
        AddRows(res, "Family", {"docId", "memId", "famId", "cc", "docno", "kd"}, rows)
    End Sub

    ''' <summary>
    ''' The links as DocumentLinkEditor reads them, with their documents' numbers (docIdinfo, from
    ''' the documents file) and the users who made and changed them.
    ''' </summary>
    Private Sub AddLinks(ByVal res As Manager, ByVal shown As IEnumerable(Of Object()))
        AddRows(res, "DocumentLink", {"id", "docid", "crusr", "lmodusr", "crtme", "lmodtme", "title", "dest", "info"}, shown)
        Dim docIds As New HashSet(Of Long)(shown.Select(Function(l) CLng(l(1))))
        Dim docs As New Manager(Documents.Source)
        Dim rows As New List(Of Object())
        If docs.SetTable("Family") Then
            While Not docs.EOF
                If docIds.Remove(docs.ValNum("docId")) Then rows.Add(New Object() {docs.ValNum("docId"), docs.ValStr("cc"), docs.ValStr("docNo"), docs.ValStr("kd")})
                docs.MoveNext()
            End While
        End If
        AddRows(res, "docIdinfo", {"docid", "cc", "docno", "kd"}, rows)
        Dim usrIds As IEnumerable(Of Long) = shown.SelectMany(Function(l) {CLng(l(2)), CLng(l(3))}).Distinct.Where(Function(id) networkUsers.ContainsKey(id)).ToList
        AddRows(res, "user", {"usrid", "usrnme", "prenme", "nme", "email"}, usrIds.Select(Function(id) New Object() {id, networkUsers(id), "", networkUsers(id), ""}))
    End Sub

End Class
