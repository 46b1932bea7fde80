' Caches a numeric status per member id, loading missing ids from the server and writing changed
' ones back. Both directions use the InAdditionalField object type. CreateXml picks action 14 with
' a list of member ids for a download, and action 13 with member/status pairs for an upload. Reads
' of unknown ids go through Download, which stores 0 for ids the reply omits. Writes through Item
' or the plain Add overloads mark the id in syncIdList, and Upload sends the current values of all
' marked ids, clearing the marks only on success.
Imports IxsaLix.Data.XML

Public Class ServerMemStat
    Inherits Dictionary(Of Long, Long)

    Private svr As SimpleInterface = Nothing
    Private syncIdList As New List(Of Long)
    Private meUsrId As Long = 0

    Public Sub New(ByVal usrId As Long)
        meUsrId = usrId
        svr = New SimpleInterface
    End Sub

    Public Sub New(ByVal usrId As Long, ByVal inSimpleItf As SimpleInterface)
        meUsrId = usrId
        svr = inSimpleItf
    End Sub

    Public Sub Upload()
        If syncIdList.Count > 0 Then
            Dim revId As Long = 0
            ' The empty array is ignored for uploads, because AddSetPars reads the ids from
            ' syncIdList instead.
            Dim req As String = CreateXml(New Long() {}, False)

            If svr.ExecuteProcessF(ServerObject.Type.InAdditionalField, req, "", revId, False) Then
                ClearSyncList()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Defaults onlyAdd to False, which stores through the Item setter and queues the id.
    ''' </summary>
    Public Overloads Sub Add(ByVal memId As Long, ByVal stat As Long)
        Add(memId, stat, False)
    End Sub
    ''' <remarks>Stat will be removed first from the list to "onlyAdd" a stat field.
    '''  Otherwise it will be overriden.</remarks>
    Public Overloads Sub Add(ByVal memId As Long, ByVal stat As Long, ByVal onlyAdd As Boolean)
        ' With onlyAdd, the value is replaced by Remove plus MyBase.Add, bypassing the setter, so
        ' the id is not queued for upload.
        If onlyAdd Then
            If ContainsKey(memId) Then
                Me.Remove(memId)
            End If
            MyBase.Add(memId, stat)
        Else
            Me.Item(memId) = stat
        End If
    End Sub
    ''' <summary>
    ''' Changes the value in place through MyBase, so the change is not queued, and an absent id is
    ''' left alone instead of being fetched. Example: a cached 5, minus 2, leaves 3.
    ''' </summary>
    Public Overloads Sub Subtract(ByVal memId As Long, ByVal stat As Long)
        If ContainsKey(memId) Then
            MyBase.Item(memId) -= stat
        End If
    End Sub
    Public Overloads Sub Add(ByVal memIds() As Long, ByVal stat As Long)
        For Each m As Long In memIds
            Me.Item(m) = stat
        Next
    End Sub
    Default Public Overloads Property Item(ByVal memId As Long) As Long
        Get
            ' Id 0 reads as 0 and never reaches the server.
            If memId = 0 AndAlso Not Me.ContainsKey(memId) Then
                MyBase.Add(memId, 0)
            End If
            If ContainsKey(memId) Then
                Return MyBase.Item(memId)
            Else
                Return GetValueFromServer(memId)
            End If
        End Get
        Set(ByVal value As Long)
            If ContainsKey(memId) Then
                MyBase.Item(memId) = value
            Else
                MyBase.Add(memId, value)
            End If
            ' Every write queues the id once, even if the value did not change.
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

    Private Function GetValueFromServer(ByVal memId As Long) As Long
        Download(New Long() {memId})

        If ContainsKey(memId) Then
            Return MyBase.Item(memId)
        Else
            MyBase.Add(memId, 0)
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns at once for Nothing or an empty array, so no request is sent. Reply rows overwrite
    ''' cached values, including ones still waiting for upload, and requested ids missing from the
    ''' reply are stored as 0.
    ''' </summary>
    Public Sub Download(ByVal memIds() As Long)
        If memIds Is Nothing Then Exit Sub
        If memIds.Length = 0 Then Exit Sub

        Dim result As String
        Dim req As String = CreateXml(memIds, True)

        result = svr.GetServerResponse(ServerObject.Type.InAdditionalField, req)

        AddFromXml(result)

        For Each m As Long In memIds
            If Not ContainsKey(m) Then
                MyBase.Add(m, 0)
            End If
        Next
    End Sub

    Private Sub AddFromXml(ByVal inXml As String)
        Dim x As New Manager(inXml)
        Dim memId As Long = 0
        If x.IsValid Then
            ' Rows are applied in order, so a repeated memId keeps the last stat.
            If x.SetTable("statList") Then
                While Not x.EOF
                    Dim stat As Long
                    memId = x.ValNum("memId")
                    stat = x.ValNum("stat")
                    If ContainsKey(memId) Then
                        MyBase.Item(memId) = stat
                    Else
                        MyBase.Add(memId, stat)
                    End If
                    x.MoveNext()
                End While
            End If
        End If
    End Sub

    Private Function CreateXml(ByVal memIds() As Long, ByVal isRequest As Boolean) As String
        Dim x As New Manager

        x.AddTable("info")
        x.AddField("action")
        x.AddField("usrid")

        x.AddNew()
        x.ValNum("usrid") = meUsrId
        If isRequest Then
            x.ValNum("action") = 14
            AddRequestPars(x, memIds)
        Else
            x.ValNum("action") = 13
            AddSetPars(x)
        End If

        Return x.Source
    End Function

    Private Sub AddRequestPars(ByRef x As Manager, ByVal memIds() As Long)
        x.AddTable("statList")
        x.AddField("memid")

        For Each m As Long In memIds
            x.AddNew()
            x.ValNum("memid") = m
        Next
    End Sub

    Private Sub AddSetPars(ByVal x As Manager)
        x.AddTable("statList")
        x.AddField("memid")
        x.AddField("stat")
        ' Ids that are queued but no longer in the dictionary are skipped instead of sent.
        For Each m As Long In syncIdList
            If ContainsKey(m) Then
                x.AddNew()
                x.ValNum("memid") = m
                x.ValNum("stat") = MyBase.Item(m)
            End If
        Next
    End Sub
End Class
