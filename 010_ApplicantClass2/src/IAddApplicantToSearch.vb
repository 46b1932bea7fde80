''' <summary>
''' Declares four Subs, each taking a Long-to-String dictionary, named for adding entries to
''' different searches.
''' </summary>
Public Interface IAddApplicantToSearch
    Sub AddToOriginalSearch(ByVal lst As Dictionary(Of Long, String))
    Sub AddToEpoStdSearch(ByVal lst As Dictionary(Of Long, String))
    Sub AddtoSearch(ByVal lst As Dictionary(Of Long, String))
    Sub AddtoSipStdSearch(ByVal lst As Dictionary(Of Long, String))
End Interface
