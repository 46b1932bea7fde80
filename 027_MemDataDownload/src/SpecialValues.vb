Public Class MemberValue
    Inherits DownloadValue
    ''' <summary>
    ''' Members are keyed by document id.
    ''' </summary>
    Public List As New Dictionary(Of Integer, SipServerComm.SipPatentMember)

    Public Sub New(ByVal inMemId As Long)
        MemId = inMemId
        Type = DownloadParameterType.Family
    End Sub

    Public Sub Add(ByVal memId As Long, ByVal docId As Long, ByVal cc As String, ByVal docNo As String, ByVal kd As String, ByVal filed As Date, ByVal published As Date)
        Dim mem As New SipServerComm.SipPatentMember(memId, docId, cc, docNo, kd)
        mem.Filed = filed
        mem.Published = published
        ' A later Add with the same document id replaces the earlier member.
        If List.ContainsKey(mem.DocId) Then
            List.Item(mem.DocId) = mem
        Else
            List.Add(mem.DocId, mem)
        End If
    End Sub
End Class

Public Class BiblioValue
    Inherits DownloadValue
    Public Published As Date
    Public Filed As Date
    Public LegalState As Integer

    Public Sub New(ByVal inMemId As Long, ByVal pub As Date, ByVal fil As Date, ByVal ls As Integer)
        MemId = inMemId
        Type = DownloadParameterType.Biblio
        Published = pub
        Filed = fil
        LegalState = ls
    End Sub
End Class

Public Class SegmentValue
  Inherits DownloadValue
  ''' <summary>
  ''' Each entry is a two-element array {sgtId, famId}.
  ''' </summary>
  Public List As New List(Of Integer())

  Public Sub New(ByVal inMemId As Long)
    MemId = inMemId
    Type = DownloadParameterType.Segment
  End Sub

  Public Sub Add(ByVal sgtId As Long, ByVal famId As Long)
    ' The Long arguments go into an Integer array, so a value above Integer.MaxValue throws
    ' OverflowException.
    List.Add({sgtId, famId})
  End Sub

End Class

Public Class DocCmtStatValue
  Inherits DownloadValue
  Public StatList As New SipServerComm.DocCmtStatusList
  Public DocStatList As New List(Of SipServerComm.DocStatRel)
  ''' <summary>
  ''' Keeps the family id from the most recent AddDocument call.
  ''' </summary>
  Public FamId As Long = 0

    Public Sub New(ByVal inMemId As Long)
        MemId = inMemId
        Type = DownloadParameterType.DocCmtStat
    End Sub

    Public Sub AddStatus(ByVal s As SipServerComm.DocCmtStatus)
        ' The first status with a given Id is kept, and later duplicates are ignored.
        If StatList.ContainsKey(s.Id) = False Then StatList.Add(s.Id, s)
    End Sub

    Public Sub AddDocument(ByVal inFamId As Long, ByVal inDocId As Long, ByVal statId As Long)
        FamId = inFamId
        DocStatList.Add(New SipServerComm.DocStatRel(inDocId, statId))
    End Sub
End Class

Public Class AddFldValue
  Inherits DownloadValue
  Public FieldList As New SipServerComm.AdditionalFieldList
  Public FieldValues As New SipServerComm.AdditionalFieldDataList

  Public Sub New(ByVal inMemId As Long)
    MemId = inMemId
    Type = DownloadParameterType.AddFldVal
  End Sub

End Class


Public Class FullTextLG
  Inherits DownloadValue
  Public LGList As New Dictionary(Of Integer, List(Of String))

  Public Sub New(ByVal inMemId As Long)
    MemId = inMemId
    Type = DownloadParameterType.FullTextLG
  End Sub

End Class
