''' <summary>
''' represents a server segment
''' </summary>
Public Class SipServerSegment

    ''' <summary>
    ''' Clone copies fields one by one. String fields refer to the same instances, but strings are
    ''' immutable, so changing a field on the copy leaves the original untouched.
    ''' </summary>
    Public Id As Long
    Public ParId As Long
    Public Pms As Long
    Public Name As String
    Public FamilyCount As Long
    Public LastModUserId As Long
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

    Public Sub New()
    End Sub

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
        Dim inSgt As New SipServerSegment
        inSgt.Id = Id
        inSgt.ParId = ParId
        inSgt.Pms = Pms
        inSgt.Name = Name
        inSgt.Description = Description
        inSgt.FamilyCount = FamilyCount
        inSgt.LastModUserId = LastModUserId
        inSgt.LastModTime = LastModTime
        inSgt.Comment = Comment
        inSgt.SearchId = SearchId
        inSgt.FilterId = FilterId
        inSgt.IsGarbageCollector = IsGarbageCollector
        inSgt.IsObservated = IsObservated
        inSgt.IsTopLevel = IsTopLevel
        inSgt.IsMyFolder = IsMyFolder
        inSgt.IsMemBased = IsMemBased
        Return inSgt
    End Function

End Class
