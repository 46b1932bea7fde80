' Caches a numeric statistic per member id, loads missing values from the server and uploads
' changed ones, with syncIdList doubling as the lock object for all state. A read through Item
' falls back to Download for an unknown id. A write through Item or Add(memId, stat) queues the id
' in syncIdList. Upload, which UploadAsync runs on a new thread, builds the set request and a
' snapshot of the sent values under the lock, sends it outside the lock, and on success removes
' only ids whose value has not changed since. Download makes its server call outside the lock and
' merges the reply under it.
#Region " Imports "

#End Region

Public Class ServerMemStat
    Inherits Dictionary(Of Int64, Int64)

#Region " Members "

    ''' <summary>
    ''' Ids changed since their last successful upload. The same object is the monitor for every
    ''' SyncLock in this class, so it must never be reassigned.
    ''' </summary>
    Private syncIdList As New List(Of Int64)
    Private meUsrId As Int64 = 0

#End Region

#Region " Constructor "

    Public Sub New(ByVal usrId As Int64)
        MyBase.New()

        meUsrId = usrId
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Each call starts a new thread and returns at once, without waiting for the upload.
    ''' </summary>
    Public Sub UploadAsync()
        Dim trd As New Threading.Thread(New Threading.ThreadStart(AddressOf Upload))
        trd.Start()
    End Sub

    Public Sub Upload()
        Dim reqId As Int64 = 0

        If syncIdList.Count > 0 Then
            Dim reqType As Integer = ServerObject.Type.SBOSetMemberStats
            Dim xml As String
            Dim sentStats As New Dictionary(Of Int64, Int64)
            ' The request is built under the lock that every change takes, and the values sent
            ' are kept, so an id changed while the request is on its way stays queued.
            SyncLock syncIdList
                ' The empty array is ignored for a set request. AddSetPars reads syncIdList and
                ' the dictionary directly, which is why this runs inside the lock.
                xml = CreateXml(New Int64() {}, False)
                For Each memId As Int64 In syncIdList
                    ' Ids no longer in the dictionary are neither sent nor recorded here.
                    If Me.ContainsKey(memId) Then sentStats.Add(memId, MyBase.Item(memId))
                Next
            End SyncLock
            Dim outXml As String = ""

            ' The server call runs outside the lock, so reads and writes are not blocked while it
            ' is in progress.
            If SimpleInterface.ExecuteProcessF(reqType, xml, outXml, reqId, False) Then
                Me.ClearSyncList(sentStats)
            End If
        End If
    End Sub

    Public Overloads Sub Add(ByVal memId As Int64, ByVal stat As Int64)
        Add(memId, stat, False)
    End Sub

    ''' <summary>
    ''' With onlyAdd the value is replaced through Remove and MyBase.Add and the id is not queued
    ''' for upload. Otherwise the value goes through the Item setter, which queues it.
    ''' </summary>
    Public Overloads Sub Add(ByVal memId As Int64, ByVal stat As Int64, ByVal onlyAdd As Boolean)
        SyncLock syncIdList
            If onlyAdd Then
                If ContainsKey(memId) Then
                    Me.Remove(memId)
                End If
                MyBase.Add(memId, stat)
            Else
                Me.Item(memId) = stat
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Changes only an id that is already cached, and does not queue it. Example: a cached 10 minus
    ''' 3 becomes 7 locally, while an unknown id stays absent rather than becoming -3.
    ''' </summary>
    Public Sub Subtract(ByVal memId As Int64, ByVal stat As Int64)
        SyncLock syncIdList
            If ContainsKey(memId) Then
                MyBase.Item(memId) -= stat
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Each id is written through the Item setter, so each one takes the lock on its own and is
    ''' queued.
    ''' </summary>
    Public Overloads Sub Add(ByVal memIds() As Int64, ByVal stat As Int64)
        For Each itm As Int64 In memIds
            Me.Item(itm) = stat
        Next itm
    End Sub


    ''' <summary>
    ''' An unknown id is downloaded while the getter still holds the lock. Download takes the same
    ''' monitor again, which works because Monitor is reentrant on one thread.
    ''' </summary>
    Default Public Overloads Property Item(ByVal memId As Int64) As Int64
        Get
            SyncLock syncIdList
                ' Id 0 request will always return an empty comment
                If memId = 0 Then
                    If Not MyBase.ContainsKey(memId) Then
                        MyBase.Add(memId, 0)
                    End If
                End If

                If MyBase.ContainsKey(memId) Then
                    Return MyBase.Item(memId)
                Else
                    Return GetValueFromServer(memId)
                End If
            End SyncLock
        End Get
        Set(ByVal value As Int64)
            SyncLock syncIdList
                If MyBase.ContainsKey(memId) Then
                    MyBase.Item(memId) = value
                Else
                    MyBase.Add(memId, value)
                End If

                Me.AddIdToSyncList(memId)
            End SyncLock

        End Set
    End Property

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Called only from the Item setter under the lock, and keeps each id at most once.
    ''' </summary>
    Private Sub AddIdToSyncList(ByVal memId As Int64)
        If Not syncIdList.Contains(memId) Then
            syncIdList.Add(memId)
        End If

    End Sub

    ''' <summary>
    ''' Ids whose sent value is still the current one leave the list, as do ids no longer in the
    ''' dictionary (they are never sent).
    ''' </summary>
    Private Sub ClearSyncList(ByVal sentStats As Dictionary(Of Int64, Int64))
        SyncLock syncIdList
            ' Example: 5 is sent, then the value is set to 6 before the call returns. Since 5
            ' differs from 6, the id stays queued for the next upload.
            syncIdList.RemoveAll(Function(m As Int64) Not Me.ContainsKey(m) OrElse (sentStats.ContainsKey(m) AndAlso sentStats(m) = Me.Item(m)))
        End SyncLock

    End Sub

    Private Function GetValueFromServer(ByVal memId As Int64) As Int64
        Me.Download(New Int64() {memId})
        If MyBase.ContainsKey(memId) Then
            Return MyBase.Item(memId)
        End If
        ' should not happen, but if fails set to 0
        MyBase.Add(memId, 0)
        Return 0

    End Function

    ''' <summary>
    ''' Ids the server omits are stored as 0 so they are not fetched again. Server values overwrite
    ''' cached ones without being queued.
    ''' </summary>
    Public Sub Download(ByVal memIds() As Int64)
        If memIds Is Nothing Then Return
        If memIds.Length = 0 Then Return

        Dim reqXml As String = CreateXml(memIds, True)
        Dim outXml As String
        ' The request is sent before the lock is taken. When called from the Item getter, the
        ' caller already holds the lock.
        outXml = SimpleInterface.GetServerResponse(ServerObject.Type.InAdditionalField, reqXml)

        SyncLock syncIdList
            AddFromXml(outXml)
            For Each itm As Int64 In memIds
                If Not Me.ContainsKey(itm) Then
                    MyBase.Add(itm, 0)
                End If
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs under the lock taken in Download. Each "statList" row overwrites or adds its member's
    ''' value.
    ''' </summary>
    Private Sub AddFromXml(ByVal inXml As String)
        Dim xmlMan As New IxsaLix.Data.XML.Manager(inXml)
        Dim memId As Int64 = 0
        If xmlMan.IsValid Then
            If xmlMan.SetTable("statList") Then
                Do While Not xmlMan.EOF
                    memId = xmlMan.ValNum("memId")

                    If Me.ContainsKey(memId) Then
                        MyBase.Item(memId) = xmlMan.ValNum("stat")
                    Else
                        MyBase.Add(memId, xmlMan.ValNum("stat"))
                    End If
                    xmlMan.MoveNext()
                Loop
            End If
        End If
    End Sub

    ''' <summary>
    ''' A request uses action 14 and lists memIds. A set uses action 13 and lists the queued ids
    ''' with their current values.
    ''' </summary>
    Private Function CreateXml(ByVal memIds() As Int64, ByVal isRequest As Boolean) As String
        Dim xmlMan As New IxsaLix.Data.XML.Manager

        xmlMan.AddTable("info")
        xmlMan.AddField("action")
        xmlMan.AddField("usrid")

        xmlMan.AddNew()
        xmlMan.ValNum("usrid") = meUsrId

        If isRequest Then
            xmlMan.ValNum("action") = 14
            Me.AddRequestPars(xmlMan, memIds)
        Else
            xmlMan.ValNum("action") = 13
            AddSetPars(xmlMan)
        End If

        Return xmlMan.Source
    End Function

    Private Sub AddRequestPars(ByRef x As IxsaLix.Data.XML.Manager, ByVal memIds() As Int64)
        x.AddTable("statList")
        x.AddField("memid")
        For Each memId As Int64 In memIds
            x.AddNew()
            x.ValNum("memid") = memId
        Next
    End Sub

    ''' <summary>
    ''' Reads syncIdList and the dictionary, so it must run under the lock, as it does in Upload.
    ''' </summary>
    Private Sub AddSetPars(ByVal x As IxsaLix.Data.XML.Manager)
        x.AddTable("statList")
        x.AddField("memid")
        x.AddField("stat")
        For Each memId As Int64 In syncIdList
            If Me.ContainsKey(memId) Then
                x.AddNew()
                x.ValNum("memid") = memId
                x.ValNum("stat") = MyBase.Item(memId)
            End If
        Next
    End Sub

#End Region

End Class
