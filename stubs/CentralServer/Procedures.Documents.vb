' Stands in for the central message server (the maker's, absent): the document download (128), the families (53), the member data (120).
Imports IxsaLix.Data.XML

Partial Public Class Procedures

    ''' <summary>
    ''' The answer to a request of this group, or Nothing for a request of another.
    ''' </summary>
    Private Function AnswerDocuments(ByVal procNo As Long, ByVal xml As String) As String
        Return Nothing
    End Function

End Class
