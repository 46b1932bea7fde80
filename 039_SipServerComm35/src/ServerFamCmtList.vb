''' <summary>
''' Keeps a per-user cache of comment strings keyed by member id, loaded lazily from the server and
''' written back in batches. Reading an unknown id through Item calls Download for that one id. Any
''' id the reply leaves out is cached as an empty string, so later reads of it are answered from the
''' cache. Writes through Item or the Add overloads overwrite existing keys and queue the id in
''' syncIdList. Upload sends only queued ids that also have a family id from SetFamMemId, so that
''' call must come first for an entry to reach the server.
''' </summary>
Public Class ServerFamCmtList
    Inherits Dictionary(Of Long, String)

    Private svr As SimpleInterface = Nothing
    ''' <summary>
    ''' Member ids changed locally and not yet uploaded, without duplicates because AddIdToSyncList
    ''' checks Contains first.
    ''' </summary>
    Private syncIdList As New List(Of Long)
    ''' <summary>
    ''' Maps member id to family id, and only ids found here go into an upload request. The first
    ''' family id wins, because SetFamMemId ignores later ones for the same member.
    ''' </summary>
    Private famMemId As New Dictionary(Of Long, Long)
    Private meUsrId As Long = 0

    Public Sub New(ByVal usrId As Long)
        meUsrId = usrId
        svr = New SimpleInterface
    End Sub

    Public Sub New(ByVal usrId As Long, ByVal inSimpleItf As SimpleInterface)
        meUsrId = usrId
        svr = inSimpleItf
    End Sub

    ''' <summary>
    '''  Upload all data that has been modified since the last upload
    ''' </summary>
    Public Sub Upload()
        If syncIdList.Count > 0 Then
            Dim revId As Long = 0
            If svr.ExecuteProcessF(ServerObject.Type.SetLeadFamData, _
                CreateSetRequest(syncIdList.ToArray), "", revId, False) Then
                ' Sent ids leave the queue only when the server call succeeds. On failure the ids
                ' stay queued for a later Upload.
                syncIdList.RemoveAll(Function(m As Long) famMemId.ContainsKey(m))
            End If
        End If
    End Sub

    ''' <summary>
    '''  Set the corresponding lead family id that might be used to set an entry in the database
    ''' </summary>
    ''' <param name="memId">memId of the entry</param>
    ''' <param name="famId">the lead family id</param>
    ''' <remarks>This data is not persistent, it is just relevant for Uploading data to the server</remarks>
    Public Sub SetFamMemId(ByVal memId As Long, ByVal famId As Long)
        If Not famMemId.ContainsKey(memId) Then
            famMemId.Add(memId, famId)
        End If
    End Sub

    ''' <summary>
    ''' Shadows Dictionary.Add. An existing key is overwritten instead of throwing, and the id is
    ''' queued through the Item setter.
    ''' </summary>
    Public Overloads Sub Add(ByVal memId As Long, ByVal cmt As String)
        Me.Item(memId) = cmt
    End Sub
    ''' <summary>
    ''' Gives every id in the array the same comment, and each id is queued once.
    ''' </summary>
    Public Overloads Sub Add(ByVal memId() As Long, ByVal cmt As String)
        For Each m As Long In memId
            Me.Item(m) = cmt
        Next
    End Sub
    Default Public Overloads Property Item(ByVal memId As Long) As String
        Get
            ' Id 0 reads as an empty string and is never sent to the server.
            If memId = 0 AndAlso Not Me.ContainsKey(memId) Then
                MyBase.Add(memId, "")
            End If
            If ContainsKey(memId) Then
                Return MyBase.Item(memId)
            Else
                ' The getter never queues an id; only the setter does.
                Return GetValueFromServer(memId)
            End If
        End Get
        Set(ByVal value As String)
            If ContainsKey(memId) Then
                MyBase.Item(memId) = value
            Else
                MyBase.Add(memId, value)
            End If
            ' The id is queued even when the new value equals the old one.
            AddIdToSyncList(memId)
        End Set
    End Property
    Private Sub AddIdToSyncList(ByVal memId As Long)
        If Not syncIdList.Contains(memId) Then
            syncIdList.Add(memId)
        End If
    End Sub
    ''' <summary>
    '''  Reset all modifcations in memory. All modifications that are not uploaded to the server are lost!
    ''' </summary>
    Private Sub ClearSyncList()
        syncIdList.Clear()
    End Sub

    Private Function GetValueFromServer(ByVal memId As Long) As String
        ' Download already caches "" for ids the reply omits, so the value read below is either
        ' the server comment or an empty string.
        Download(New Long() {memId})

        If ContainsKey(memId) Then
            Return MyBase.Item(memId)
        Else
            MyBase.Add(memId, "")
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Fetches comments for all given ids in one call. Reply rows overwrite cached values,
    ''' including local edits not yet uploaded, and ids the reply omits are cached as "". memIds
    ''' must not be Nothing: CreateGetRequest accepts it, but the loop below would throw.
    ''' </summary>
    Public Sub Download(ByVal memIds() As Long)
        Dim result As String
        Dim req As String = CreateGetRequest(memIds)
        result = svr.GetServerResponse(ServerObject.Type.SBODownloadMemberData, req)

        AddFromXml(result)

        For Each m As Long In memIds
            If Not ContainsKey(m) Then
                MyBase.Add(m, "")
            End If
        Next
    End Sub

    Private Sub AddFromXml(ByVal inXml As String)
        Dim x As New IxsaLix.Data.XML.Manager(inXml)
        Dim memId As Long = 0
        If x.IsValid Then
            ' Reads rows from the "Comment" table, not the "cmtLst" table used by the request.
            ' Rows are applied in order, so a repeated memId keeps its last comment.
            If x.SetTable("Comment") Then
                While Not x.EOF
                    Dim cmt As String
                    memId = x.ValNum("memId")
                    cmt = x.ValStr("cmt")
                    If ContainsKey(memId) Then
                        MyBase.Item(memId) = cmt
                    Else
                        MyBase.Add(memId, cmt)
                    End If
                    x.MoveNext()
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one "info" row with the user id, then one "cmtLst" row for each requested member id.
    ''' </summary>
    Private Function CreateGetRequest(ByVal memIds() As Long) As String
        Dim x As New IxsaLix.Data.XML.Manager

        x.AddTable("info")
        x.AddField("usrId")
        x.AddNew()
        x.ValNum("usrId") = meUsrId

        x.AddTable("cmtLst")
        x.AddField("memId")

        If Not memIds Is Nothing Then
            For Each m As Long In memIds
                x.AddNew()
                x.ValNum("memId") = m
            Next
        End If
        Return x.Source
    End Function

    Private Function CreateSetRequest(ByVal memIds() As Long) As String
        Dim x As New IxsaLix.Data.XML.Manager

        x.AddTable("info")
        x.AddField("setnetcmt")
        x.AddField("usrid")
        x.AddNew()
        x.ValStr("setnetcmt") = "true"
        x.ValNum("usrid") = meUsrId

        x.AddTable("netcmt")
        x.AddField("famId")
        x.AddField("netCmt")
        x.AddField("LMod")
        x.AddField("memid")
        For Each m As Long In memIds
            If famMemId.ContainsKey(m) Then
                x.AddNew()
                x.ValStr("famId") = famMemId.Item(m)
                ' Me(m) goes through the Item getter; a queued id was stored by the setter, so
                ' this reads the cached comment.
                x.ValStr("netCmt") = Me(m)
                x.ValDate("LMod") = New DateTime(3000, 1, 1)
                x.ValStr("memid") = m
            End If
        Next

        Return x.Source
    End Function

End Class
