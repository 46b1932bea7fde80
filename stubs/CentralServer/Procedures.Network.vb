' Stands in for the central message server (the maker's, absent): the user's network info (159) and the document links (135).
Imports IxsaLix.Data.XML

Partial Public Class Procedures

    ''' <summary>
    ''' The answer to a request of this group, or Nothing for a request of another.
    ''' </summary>
    Private Function AnswerNetwork(ByVal procNo As Long, ByVal xml As String, ByVal usrId As Long) As String
        Return Nothing
    End Function

End Class
