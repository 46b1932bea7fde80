''' <summary>
''' Holds the collections and models for document comment statuses and their per-group permissions.
''' Statuses are keyed by Long Id in DocCmtStatusList, and comments by Long Id in DocCommentList.
''' Each DocCmtStatus owns a DocCmtStatGrpPmsList through WithEvents. Every public Add or Remove on
''' that list raises SomethingChanged, and the status handles it by recomputing its own Pms as the
''' highest Pms among entries whose StatId equals its Id. An Add first silently drops existing
''' entries with the same StatId and GrpId, then appends the new ones, so a change fires the event
''' only once. Clone and InitFromStat copy only Id, Text, Value, Color and Icon. The copy therefore
''' starts with notSet Pms and an empty group list.
''' </summary>
Public Class FamCommentList
    Inherits List(Of FamilyComment)
End Class

Public Class DocCmtStatusList
    Inherits Dictionary(Of Long, DocCmtStatus)
End Class

Public Class DocCommentList
    Inherits Dictionary(Of Long, DocumentComment)
End Class

Public Class DocStatRel
    Public DocId As Long = 0
    Public StatId As Long = 0

    Public Sub New()

    End Sub

    Public Sub New(ByVal inDocId As Long, ByVal inStatId As Long)
        DocId = inDocId
        StatId = inStatId
    End Sub

End Class

Public Class DocCmtStatGrpPms
    Public GrpId As Long = 0
    Public StatId As Long = 0
    Public Pms As DocCmtStatPms = DocCmtStatPms.notSet
    Public OrgPms As DocCmtStatPms = DocCmtStatPms.notSet

    Public Sub New()

    End Sub

    Public Sub New(ByVal inGrpId As Long, ByVal inStatId As Long, ByVal inPms As DocCmtStatPms)
        GrpId = inGrpId
        StatId = inStatId
        Pms = inPms
    End Sub

    Public Sub New(ByVal inGrpId As Long, ByVal inStatId As Long, ByVal inPms As DocCmtStatPms, ByVal inOrgPms As DocCmtStatPms)
        GrpId = inGrpId
        StatId = inStatId
        Pms = inPms
        OrgPms = inOrgPms
    End Sub

End Class

Public Class DocCmtStatGrpPmsList
    Inherits List(Of DocCmtStatGrpPms)
    Public Event SomethingChanged()

    Public Overloads Sub Add(ByVal grpPms As DocCmtStatGrpPms)
        Add(New DocCmtStatGrpPms() {grpPms})
    End Sub

    Public Overloads Sub Add(ByVal grpPms() As DocCmtStatGrpPms)
        Remove(grpPms, False)
        For Each g As DocCmtStatGrpPms In grpPms
            MyBase.Add(g)
        Next
        RaiseEvent SomethingChanged()
    End Sub

    Public Overloads Sub Remove(ByVal grpPms As DocCmtStatGrpPms)
        Remove(New DocCmtStatGrpPms() {grpPms})
    End Sub

    Public Overloads Sub Remove(ByVal grpPms() As DocCmtStatGrpPms)
        Remove(grpPms, True)
    End Sub

    Private Overloads Sub Remove(ByVal grpPms() As DocCmtStatGrpPms, ByVal withEvent As Boolean)
        Dim inList As New DocCmtStatGrpPmsList
        For Each g As DocCmtStatGrpPms In Me
            For Each g1 As DocCmtStatGrpPms In grpPms
                If g.StatId = g1.StatId And g.GrpId = g1.GrpId Then
                    inList.Add(g)
                End If
            Next
        Next

        For Each g As DocCmtStatGrpPms In inList
            MyBase.Remove(g)
        Next
        If withEvent Then
            RaiseEvent SomethingChanged()
        End If
    End Sub
End Class

Public Class DocCmtStatus
    Public Id As Long = 0
    Public Text As String = ""
    Public Value As Long = 0
    Public Pms As DocCmtStatPms = DocCmtStatPms.notSet
    Public Color As System.Drawing.Color = System.Drawing.Color.White
    Public Icon As System.Drawing.Image

    Public WithEvents GroupPmsList As New DocCmtStatGrpPmsList()

    Public Sub New()

    End Sub

    Public Sub New(ByVal inId As Long, ByVal inText As String)
        Id = inId
        Text = inText
    End Sub

    Public Sub New(ByVal inId As Long, ByVal inText As String, ByVal inValue As Long, ByVal inClr As System.Drawing.Color)
        Id = inId
        Text = inText
        Value = inValue
        Color = inClr
    End Sub

    Public Sub New(ByVal inId As Long, ByVal inText As String, ByVal inValue As Long, ByVal inClrARGB As Long)
        Id = inId
        Text = inText
        Value = inValue
        Color = System.Drawing.Color.FromArgb(CInt(inClrARGB))
    End Sub

    Public Sub New(ByVal inId As Long, ByVal inText As String, ByVal inValue As Long, ByVal inPms As Long, ByVal inClrARGB As Long)
        Id = inId
        Text = inText
        Value = inValue
        Pms = CType(CInt(inPms), DocCmtStatPms)
        Color = System.Drawing.Color.FromArgb(CInt(inClrARGB))
    End Sub

    Public Sub New(ByVal inId As Long, _
    ByVal inText As String, _
    ByVal inValue As Long, _
    ByVal inClr As System.Drawing.Color, _
    ByVal inIcon As System.Drawing.Image)
        Id = inId
        Text = inText
        Value = inValue
        Color = inClr
        Icon = inIcon
    End Sub


    Public Sub Init(ByVal inId As Long, _
    ByVal inText As String, _
    ByVal inValue As Long, _
    ByVal inClr As System.Drawing.Color, _
    ByVal inIcon As System.Drawing.Image)
        Id = inId
        Text = inText
        Value = inValue
        Color = inClr
        Icon = inIcon
    End Sub

    Public Sub InitFromStat(ByVal s As DocCmtStatus)
        Init(s.Id, s.Text, s.Value, s.Color, s.Icon)
    End Sub

    Public ReadOnly Property IconOK As Boolean
        Get
            Return Not Icon Is Nothing
        End Get
    End Property

    Public Function Clone() As DocCmtStatus
        Return New DocCmtStatus(Id, Text, Value, Color, Icon)
    End Function

    Private Sub UpdatePms()
        Dim newPms As Integer = 0
        For Each g As DocCmtStatGrpPms In GroupPmsList
            If g.StatId = Id Then
                If newPms < g.Pms Then newPms = g.Pms
            End If
        Next
        Pms = CType(newPms, DocCmtStatPms)
    End Sub

    Private Sub GroupPmsList_SomethingChanged() Handles GroupPmsList.SomethingChanged
        UpdatePms()
    End Sub
End Class
