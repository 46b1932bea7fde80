''' <summary>
''' represents a server segment
''' </summary>
Public Class SipServerSegment

    ''' <summary>
    ''' Key of the segment; Clone copies it along with every other field.
    ''' </summary>
    Public Id As Long
    Public ParId As Long
    Public Pms As Long
    Public Name As String
    Public FamilyCount As Long
    Public LastModUserId As Long
    ''' <summary>
    ''' Stays DateTime.MinValue until assigned, since no constructor sets it.
    ''' </summary>
    Public LastModTime As DateTime
    Public Comment As String
    Public Description As String
    Public FilterId As Long
    Public SearchId As Long
    Public IsObservated As Boolean
    Public IsGarbageCollector As Boolean
    Public IsTopLevel As Boolean
    Public IsMyFolder As Boolean
    Public IsMemBased As Boolean

    ''' <summary>
    ''' Leaves every field at its default (0, Nothing, False); Clone relies on it before copying
    ''' values over.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Sets only id, ParId, name and description; the counts, dates and flags keep their defaults.
    ''' </summary>
    Public Sub New(ByVal inId As Long, ByVal inParId As Long, ByVal inName As String, ByVal inDescription As String)
        Id = inId
        ParId = inParId
        Name = inName
        Description = inDescription
    End Sub

    ''' <summary>
    ''' clone this object
    ''' </summary>
    Public Function Clone() As SipServerSegment
        ' Copies all sixteen fields one by one, so a field added to the class must be added here
        ' or clones will lose it.
        Dim segClone As New SipServerSegment
        segClone.Id = Id
        segClone.ParId = ParId
        segClone.Pms = Pms
        segClone.Name = Name
        segClone.Description = Description
        segClone.FamilyCount = FamilyCount
        segClone.LastModUserId = LastModUserId
        segClone.LastModTime = LastModTime
        segClone.Comment = Comment
        segClone.SearchId = SearchId
        segClone.FilterId = FilterId
        segClone.IsGarbageCollector = IsGarbageCollector
        segClone.IsObservated = IsObservated
        segClone.IsTopLevel = IsTopLevel
        segClone.IsMyFolder = IsMyFolder
        segClone.IsMemBased = IsMemBased
        Return segClone
    End Function

End Class
