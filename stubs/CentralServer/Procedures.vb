' Stands in for the central message server (the maker's, absent): its answers to the numbered
' requests. The login gets a user made from the request's name, which stays logged in on the
' request's session; the session lookup (InGetUseridBySession) gets the id of that user. The option
' requests get the options the client uploaded for that user or network (the login's reply those of
' the user), and the network options the image server's address (PatDownloadURL) when one is set:
' they then turn the new image server on at it. A batch (request manager) gets
' one answer per request. The data requests are answered from the documents file, and what the
' client stores is kept per user while the stand-in runs (the Procedures.*.vb files); every other
' procedure gets an empty well-formed result, the root RN of the server's results with nothing in
' it. The procedures the client hands to its intern server never come here.
Imports IxsaLix.Data.XML

Partial Public Class Procedures

    ' The request numbers of ServerObject.Type that get an answer of their own.
    Private Const SBOLogin As Long = 9
    Private Const SBORequestManager As Long = 117
    Private Const SBOPortableLogin As Long = 131
    Private Const SBOUserOptions As Long = 132
    Private Const SBONetworkOptions As Long = 133
    Private Const InGetUseridBySession As Long = 158
    Private Const RequestManagerUtf8Send As Long = 160

    ' The image server's address that the network options hand out; none when empty.
    Public PatDownloadURL As String = ""

    ' The documents file (its setting DocumentsFile): the tables of the document download's reply
    ' (Family, Biblio, Title, ...) and which members stand in which result set and segment.
    Public Documents As New Manager()

    ' The ids of the user names that the setting SuperAdmins names: their login and the network
    ' info make them super admins.
    Public SuperAdmins As New HashSet(Of Long)

    ' Session string to the id of the user logged in on it.
    Private ReadOnly sessionUsers As New Dictionary(Of String, Long)

    ''' <summary>
    ''' The answer to one request sent on the session snStr. retCode stays 0, or is -1 when the
    ''' request is refused; the answer then holds the message. A number shifted by 2000 (the test
    ''' server) is answered the same way.
    ''' </summary>
    Public Function Answer(ByVal procNo As Long, ByVal xml As String, ByRef retCode As Long, ByVal snStr As String) As String
        retCode = 0
        Select Case procNo Mod 2000
            Case SBOLogin, SBOPortableLogin
                Return Login(xml, retCode, snStr)
            Case SBOUserOptions
                Return Options(SBOUserOptions, xml, "")
            Case SBONetworkOptions
                Return Options(SBONetworkOptions, xml, PatDownloadURL)
            Case SBORequestManager, RequestManagerUtf8Send
                Return Batch(xml, snStr)
            Case InGetUseridBySession
                Return SessionUser(xml)
            Case Else
                Dim usrId As Long = 0
                SyncLock sessionUsers
                    sessionUsers.TryGetValue(snStr, usrId)
                End SyncLock
                Dim p As Long = procNo Mod 2000
                Dim res As String = AnswerDocuments(p, xml)
                If res Is Nothing Then res = AnswerAnalyses(p, xml)
                If res Is Nothing Then res = AnswerUserData(p, xml, usrId)
                If res Is Nothing Then res = AnswerSegments(p, xml, usrId)
                If res Is Nothing Then res = AnswerNetwork(p, xml, usrId)
                If res Is Nothing Then res = AnswerEvaluation(p, xml, usrId)
                If res Is Nothing Then res = "<RN/>"
                Return res
        End Select
    End Function

    ''' <summary>
    ''' The user takes its name from the request's usrnme and its id from that name, so the same
    ''' name always gets the same id. A request without a name is refused.
    ''' The answer takes the form of the request (elements or attributes), as each client reads its own.
    ''' </summary>
    Private Function Login(ByVal xml As String, ByRef retCode As Long, ByVal snStr As String) As String
        Dim req As New Manager(xml)
        Dim name As String = ""
        If req.IsValid AndAlso req.SetTable("info") Then name = req.ValStr("usrnme")
        If name.Trim.Length = 0 Then
            retCode = -1
            Return "Invalid Login"
        End If

        Dim res As New Manager(req.XMLVersion)
        res.AddTable("result")
        For Each fld As String In New String() {"usrid", "treeid", "prename", "name", "email", "inavtype", "isSuperAdm", "dwnld", "srch", "lsdwnld", "pubKey"}
            res.AddField(fld)
        Next
        res.AddNew()
        res.ValNum("usrid") = UserId(name)
        res.ValNum("treeid") = UserTree(name)
        res.ValStr("prename") = ""
        res.ValStr("name") = name
        res.ValStr("email") = ""
        res.ValNum("inavtype") = 0
        res.ValNum("isSuperAdm") = If(SuperAdmins.Contains(UserId(name)), 1, 0)
        res.ValBool("dwnld") = False
        res.ValBool("srch") = False
        res.ValBool("lsdwnld") = False
        res.ValStr("pubKey") = ""
        LoginOptions(res)
        SyncLock sessionUsers
            sessionUsers(snStr) = UserId(name)
        End SyncLock
        Return res.Source
    End Function

    ''' <summary>
    ''' The Info row (UsrId) of the user logged in on the request's sessnStr; no row for a session
    ''' without a login.
    ''' </summary>
    Private Function SessionUser(ByVal xml As String) As String
        Dim req As New Manager(xml)
        Dim res As New Manager()
        Dim usrId As Long = 0
        If req.IsValid AndAlso req.SetTable("Info") Then
            SyncLock sessionUsers
                sessionUsers.TryGetValue(req.ValStr("sessnStr"), usrId)
            End SyncLock
        End If
        If usrId <> 0 Then
            res.AddTable("Info")
            res.AddField("UsrId")
            res.AddNew()
            res.ValNum("UsrId") = usrId
        End If
        Return res.Source
    End Function

    ''' <summary>
    ''' A positive id from the lower-cased name.
    ''' </summary>
    Public Shared Function UserId(ByVal name As String) As Long
        Dim id As Long = 0
        For Each c As Char In name.Trim.ToLower
            id = (id * 31 + AscW(c)) Mod 1000000007L
        Next
        Return id + 1
    End Function

    ' The uploaded options: "procNo/usrid/treeid" of the request to name to {type, value}.
    Private ReadOnly storedOptions As New Dictionary(Of String, Dictionary(Of String, String()))

    ''' <summary>
    ''' The login's reply (its result row filled) gets the user's options.
    ''' </summary>
    Private Sub LoginOptions(ByVal res As Manager)
        Dim key As String = SBOUserOptions & "/" & res.ValNum("usrid") & "/0"
        res.AddTable("optionList")
        res.AddField("name")
        res.AddField("type")
        res.AddField("value")
        AddOptions(res, key, Nothing)
    End Sub

    ''' <summary>
    ''' An upload (action 15: optionList name, type, value) is kept for the request's usrid or treeid;
    ''' a request (action 16) gets the kept options that it names (all with allOptions) in its
    ''' optionList, and UseNewImageServer and PatDownloadURL when an image server's address is given.
    ''' </summary>
    Private Function Options(ByVal procNo As Long, ByVal xml As String, ByVal patDownloadURL As String) As String
        Dim req As New Manager(xml)
        Dim res As New Manager()
        If Not req.IsValid OrElse Not req.SetTable("info") Then Return res.Source
        Dim key As String = procNo & "/" & req.ValNum("usrid") & "/" & req.ValNum("treeid")
        Dim action As Long = req.ValNum("action")
        Dim names As List(Of String) = If(req.ValBool("allOptions"), Nothing, New List(Of String))
        If req.SetTable("optionList") Then
            While Not req.EOF
                Dim name As String = req.ValStr("name").Trim.ToLower
                If names IsNot Nothing Then names.Add(name)
                If action = 15 AndAlso req.Value("type") <> "" Then
                    SyncLock storedOptions
                        If Not storedOptions.ContainsKey(key) Then storedOptions(key) = New Dictionary(Of String, String())
                        storedOptions(key)(name) = New String() {req.Value("type"), req.Value("value")}
                    End SyncLock
                End If
                req.MoveNext()
            End While
        End If
        If action = 16 Then
            res.AddTable("optionList")
            res.AddField("name")
            res.AddField("type")
            res.AddField("value")
            If patDownloadURL <> "" Then
                res.AddNew()
                res.ValStr("name") = "UseNewImageServer"
                res.ValNum("type") = 1
                res.ValStr("value") = "True"
                res.AddNew()
                res.ValStr("name") = "PatDownloadURL"
                res.ValNum("type") = 4
                res.ValStr("value") = patDownloadURL
            End If
            AddOptions(res, key, names)
        End If
        Return res.Source
    End Function

    ''' <summary>
    ''' A row in res's optionList for each option kept under key that names holds (each, if Nothing).
    ''' </summary>
    Private Sub AddOptions(ByVal res As Manager, ByVal key As String, ByVal names As List(Of String))
        SyncLock storedOptions
            If Not storedOptions.ContainsKey(key) Then Return
            For Each opt As KeyValuePair(Of String, String()) In storedOptions(key)
                If names IsNot Nothing AndAlso Not names.Contains(opt.Key) Then Continue For
                res.AddNew()
                res.Value("name") = opt.Key
                res.Value("type") = opt.Value(0)
                res.Value("value") = opt.Value(1)
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Each row of RequestList (id, key, xmlReq, procNo) gets a row in ResponseList with its key,
    ''' the return code and the answer to its own request.
    ''' </summary>
    Private Function Batch(ByVal xml As String, ByVal snStr As String) As String
        Dim req As New Manager(xml)
        Dim res As New Manager()
        res.AddTable("ResponseList")
        res.AddField("key")
        res.AddField("retId")
        res.AddField("response")
        If req.IsValid AndAlso req.SetTable("RequestList") Then
            While Not req.EOF
                Dim retId As Long = 0
                Dim response As String = Answer(req.ValNum("procNo"), req.ValStr("xmlReq"), retId, snStr)
                res.AddNew()
                res.ValNum("key") = req.ValNum("key")
                res.ValNum("retId") = retId
                res.ValStr("response") = response
                req.MoveNext()
            End While
        End If
        Return res.Source
    End Function

End Class
