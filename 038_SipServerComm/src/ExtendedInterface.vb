''' <summary>
''' The segment tree calls of one user: list, add, delete, move and copy segments, their details
''' and e-mail notification, and the members assigned to them. SipServerTreeSegment and
''' SipServerTreeAssign do the work, with the user id given to the constructor or to Init.
''' </summary>
Public Class ExtendedInterface

    Private meUsrId As Long = 0
    Private meTreeSegment As New SipServerTreeSegment(New SimpleInterface)
    Private meTreeAssign As New SipServerTreeAssign

    Public Sub New()
    End Sub

    Public Sub New(ByVal usrId As Long)
        Init(usrId)
    End Sub

    Public Sub Init(ByVal usrId As Long)
        meUsrId = usrId
    End Sub

#Region " Segments "
    ''' <summary>
    ''' The whole tree that the user may see, keyed by segment id.
    ''' </summary>
    Public Function SipServerSegmentList() As Dictionary(Of Long, SipServerSegment)
        Return meTreeSegment.GetSegmentList(meUsrId)
    End Function

    ''' <summary>
    ''' The tree from the given segment on.
    ''' </summary>
    Public Function SipServerSegmentList(ByVal sgtId As Long) As Dictionary(Of Long, SipServerSegment)
        Return meTreeSegment.GetSegmentList(meUsrId, sgtId, False)
    End Function

    Public Function AddServerSegment(ByVal parId As Long, ByVal txt As String, ByVal dsc As String, ByVal cmt As String, ByRef outSgt As SipServerSegment, ByVal isMemberBased As Boolean) As Boolean
        Return meTreeSegment.AddSegment(meUsrId, parId, txt, dsc, cmt, outSgt, isMemberBased)
    End Function

    Public Function DeleteServerSegemnt(ByVal sgtId As Long) As Boolean
        Return meTreeSegment.DeleteServerSegemnt(meUsrId, sgtId)
    End Function

    Public Function MoveServerSegment(ByVal sgtId As Long, ByVal parId As Long, ByVal txt As String, ByVal dsc As String, ByVal cmt As String) As Boolean
        Return meTreeSegment.MoveSegment(meUsrId, sgtId, parId, txt, dsc, cmt)
    End Function

    Public Function CopyServerSegment(ByVal sourceSgtId As Long, ByVal targetSgtId As Long, ByVal onlyStruct As Boolean) As Boolean
        Return meTreeSegment.CopySegment(meUsrId, sourceSgtId, targetSgtId, onlyStruct)
    End Function

    Public Function SetSegmentDetails(ByVal sgtId As Long, ByVal userChanged As Boolean, ByVal titleCmtDscChanged As Boolean, ByVal filterChanged As Boolean, ByVal searchChanged As Boolean, ByVal famObs As Boolean, ByVal mailFlag As Boolean, ByVal title As String, ByVal cmt As String, ByVal dsc As String, ByVal filterId As Long, ByVal searchId As Long, ByVal objUsr As Long, Optional ByRef errMsg As String = "") As Boolean
        Return meTreeSegment.SetSegmentDetails(sgtId, meUsrId, userChanged, titleCmtDscChanged, filterChanged, searchChanged, famObs, mailFlag, title, cmt, dsc, filterId, searchId, objUsr, errMsg)
    End Function

    Public Function GetSegmentNotify(ByVal sgtId As Long, ByRef outIsEnabled As Boolean) As NotifyInterval
        Return meTreeSegment.GetSegmentNotify(meUsrId, sgtId, outIsEnabled)
    End Function

    Public Sub SetSegmentNotify(ByVal sgtId As Long, ByVal isEnabled As Boolean, ByVal interval As NotifyInterval)
        meTreeSegment.SetSegmentNotify(meUsrId, sgtId, isEnabled, interval)
    End Sub
#End Region

#Region " Members of a segment "
    ''' <summary>
    ''' The raw reply listing the members of one segment.
    ''' </summary>
    Public Function SipServerSegmentPatXML(ByVal sgtId As Long) As String
        Return meTreeAssign.GetSegmentPatentsXML(meUsrId, sgtId)
    End Function

    ''' <summary>
    ''' Each row of ids holds a segment id and a member id.
    ''' </summary>
    Public Function AssignMemIdsToSegment(ByVal ids As Long(,), ByRef resStr As String) As Boolean
        Return meTreeAssign.AssignMemIds(meUsrId, ids, resStr)
    End Function

    Public Function DeAssignMemIdsToSegment(ByVal sgtId As Long, ByVal ids() As Long, ByRef resStr As String) As Boolean
        Return meTreeAssign.DeAssignMemIds(meUsrId, sgtId, ids, resStr)
    End Function

    Public Function AssignMemIdsToMembasedSegment(ByVal sgtId As Long, ByVal ids() As Long, ByRef resStr As String) As Boolean
        Return meTreeAssign.AssignMemIdsToMembasedSegment(meUsrId, sgtId, ids, resStr)
    End Function

    Public Function DeAssignMemIdsFromMembasedSegment(ByVal sgtId As Long, ByVal ids() As Long, ByRef resStr As String) As Boolean
        Return meTreeAssign.DeAssignMemIdsFromMembasedSegment(meUsrId, sgtId, ids, resStr)
    End Function
#End Region

End Class
