''' <summary>
''' Plain data record for one server segment: its id and parent id, name, counts, modification
''' details, linked filter and search ids, and flags. Clone returns a new instance with every field
''' copied one by one. Strings are shared references, and since .NET strings cannot change,
''' assigning new values on the clone leaves the original untouched.
''' </summary>
Public Class SipServerSegment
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

    Public Function Clone() As SipServerSegment
        Dim segClone As SipServerSegment = New SipServerSegment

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
        segClone.IsMyFolder = IsMyFolder
        segClone.IsMemBased = IsMemBased
        segClone.IsTopLevel = IsTopLevel

        Return segClone
    End Function
End Class
