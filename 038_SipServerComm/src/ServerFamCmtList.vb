' Caches comment strings per member id, fetches missing ones from the server on read and queues
' changed ones for upload. A read through the default Item checks the dictionary first. An unknown
' id goes through GetValueFromServer to Download, which stores the server's "Comment" rows and
' stores "" for any requested id still absent, so the next read of that id stays local. A write
' through Item or either Add records the id in syncIdList. Upload sends only the ids that
' SetFamMemId has given a family id, so that call must come first for a comment to leave the
' queue.
#Region " Imports "
#End Region


Public Class ServerFamCmtList
    Inherits Dictionary(Of Int64, String)

#Region " Members "

    ''' <summary>
    ''' Ids written locally since their last successful upload, each held once.
    ''' </summary>
    Private syncIdList As New List(Of Int64)
    ''' <summary>
    ''' Member id to family id, filled only by SetFamMemId; CreateSetRequest skips ids missing here.
    ''' </summary>
    Private famMemId As New Dictionary(Of Int64, Int64)
    ''' <summary>
    ''' User id sent in every get and set request.
    ''' </summary>
    Private meUsrId As Int64 = 0

#End Region

#Region " Constructor "

    Public Sub New(ByVal usrId As Int64)
        MyBase.New()

        meUsrId = usrId
    End Sub

#End Region

#Region " Public Methods "

    Public Sub Upload()
        Dim reqId As Int64 = 0

        ' Sent ids leave the sync list only when the server call succeeds, so a failed upload is
        ' retried with the same ids next time.
        If syncIdList.Count > 0 Then
            Dim reqType As Integer = ServerObject.Type.SBOGETNetComments
            ' Each sent comment is read back through Item, so it is the current local value at the
            ' moment the request is built.
            Dim reqXml As String = CreateSetRequest(syncIdList.ToArray())
            Dim outXml As String = ""

            If SimpleInterface.ExecuteProcessF(reqType, reqXml, outXml, reqId, False) Then
                syncIdList.RemoveAll(Function(m As Int64) famMemId.ContainsKey(m))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The first family id recorded for a member wins. Members without one are left out of the
    ''' upload and stay in the sync list until they have one.
    ''' </summary>
    Public Sub SetFamMemId(ByVal memId As Int64, ByVal famId As Int64)
        If Not famMemId.ContainsKey(memId) Then
            famMemId.Add(memId, famId)
        End If
    End Sub


    ''' <summary>
    ''' Unlike the inherited Dictionary.Add, this replaces an existing comment instead of throwing,
    ''' and queues the id for upload.
    ''' </summary>
    Public Overloads Sub Add(ByVal memId As Int64, ByVal cmt As String)
        Me.Item(memId) = cmt

    End Sub

    ''' <summary>
    ''' Every id in the array gets the same comment, and each one is queued through the Item setter.
    ''' </summary>
    Public Overloads Sub Add(ByVal memId() As Int64, ByVal cmt As String)

        For Each itm As Int64 In memId
            Me.Item(itm) = cmt
        Next itm

    End Sub


    ''' <summary>
    ''' A read of any unknown non-zero id costs one server round trip, after which the id stays
    ''' cached. A write always queues the id, even when the value is unchanged.
    ''' </summary>
    Default Public Overloads Property Item(ByVal memId As Int64) As String
        Get
            ' Id 0 request will always return an empty comment
            If memId = 0 Then
                If Not MyBase.ContainsKey(memId) Then
                    MyBase.Add(memId, "")
                End If
            End If

            If MyBase.ContainsKey(memId) Then
                Return MyBase.Item(memId)
            Else
                Return GetValueFromServer(memId)
            End If
        End Get
        Set(ByVal value As String)
            If MyBase.ContainsKey(memId) Then
                MyBase.Item(memId) = value
            Else
                MyBase.Add(memId, value)
            End If

            AddIdToSyncList(memId)

        End Set
    End Property

#End Region

#Region " Private Methods "

    Private Sub AddIdToSyncList(ByVal memId As Int64)
        If Not syncIdList.Contains(memId) Then
            syncIdList.Add(memId)
        End If

    End Sub

    Private Sub ClearSyncList()
        syncIdList.Clear()

    End Sub

    ''' <summary>
    ''' Download always stores a value for the requested id, so the lookup after it finds the id.
    ''' </summary>
    Private Function GetValueFromServer(ByVal memId As Int64) As String
        Me.Download(New Int64() {memId})
        If MyBase.ContainsKey(memId) Then
            Return MyBase.Item(memId)
        End If
        ' should not happen, but if fails set to ""
        MyBase.Add(memId, "")
        Return ""
    End Function

    ''' <summary>
    ''' Ids the server omits are stored as "" so they are not fetched again. Server values overwrite
    ''' cached ones, including local edits not yet uploaded, and are not queued. Rows for ids that
    ''' were not asked for are stored as well.
    ''' </summary>
    Public Sub Download(ByVal memIds() As Int64)
        Dim reqXml As String = CreateGetRequest(memIds)
        Dim outXml As String
        outXml = SimpleInterface.GetServerResponse(ServerObject.Type.SBODownloadMemberData, reqXml)
        AddFromXml(outXml)
        For Each itm As Int64 In memIds
            If Not Me.ContainsKey(itm) Then
                MyBase.Add(itm, "")
            End If
        Next

    End Sub

    ''' <summary>
    ''' Stores every "Comment" row through MyBase, so loaded values never enter syncIdList; invalid
    ''' XML or a missing table changes nothing.
    ''' </summary>
    Private Sub AddFromXml(ByVal inXml As String)
        Dim xmlMan As New IxsaLix.Data.XML.Manager(inXml)
        Dim memId As Int64 = 0
        If xmlMan.IsValid Then
            If xmlMan.SetTable("Comment") Then
                Do While Not xmlMan.EOF
                    memId = xmlMan.ValNum("memId")

                    If Me.ContainsKey(memId) Then
                        MyBase.Item(memId) = xmlMan.ValStr("cmt")
                    Else
                        MyBase.Add(memId, xmlMan.ValStr("cmt"))
                    End If
                    xmlMan.MoveNext()
                Loop
            End If
        End If

    End Sub

    ''' <summary>
    ''' One "info" row carries the user id, then one "cmtLst" row per member id; a Nothing array
    ''' gives an empty "cmtLst" table.
    ''' </summary>
    Private Function CreateGetRequest(ByVal memIds() As Int64) As String
        Dim xmlMan As New IxsaLix.Data.XML.Manager

        xmlMan.AddTable("info")
        xmlMan.AddField("usrId")

        xmlMan.AddNew()
        xmlMan.ValNum("usrId") = meUsrId

        xmlMan.AddTable("cmtLst")
        xmlMan.AddField("memId")
        If Not memIds Is Nothing Then
            For Each memId As Int64 In memIds
                xmlMan.AddNew()
                xmlMan.ValNum("memId") = memId
            Next
        End If
        Return xmlMan.Source
    End Function

    ''' <summary>
    ''' The "info" row sets setnetcmt to "true". Each "netcmt" row carries the family id and member
    ''' id as strings, the comment, and the same fixed LMod date of 1 January 3000.
    ''' </summary>
    Private Function CreateSetRequest(ByVal memIds() As Int64) As String
        Dim xmlMan As New IxsaLix.Data.XML.Manager

        xmlMan.AddTable("info")
        xmlMan.AddField("setnetcmt")
        xmlMan.AddField("usrid")
        xmlMan.AddNew()
        xmlMan.ValStr("setnetcmt") = "true"
        xmlMan.ValNum("usrid") = meUsrId

        xmlMan.AddTable("netcmt")
        xmlMan.AddField("famId")
        xmlMan.AddField("netCmt")
        xmlMan.AddField("LMod")
        xmlMan.AddField("memid")
        For Each memId As Int64 In memIds
            ' only with valid family id
            If famMemId.ContainsKey(memId) Then
                xmlMan.AddNew()
                xmlMan.ValStr("famId") = CStr(famMemId.Item(memId))
                xmlMan.ValStr("netCmt") = Me.Item(memId)
                xmlMan.ValDate("LMod") = New DateTime(3000, 1, 1)
                xmlMan.ValStr("memid") = CStr(memId)
            End If
        Next

        Return xmlMan.Source
    End Function

#End Region


End Class
