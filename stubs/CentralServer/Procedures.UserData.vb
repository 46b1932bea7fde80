' Stands in for the central message server (the maker's, absent): the applicant groups (146) and their rights (10001, 10002).
Imports IxsaLix.Data.XML

Partial Public Class Procedures

    ''' <summary>
    ''' The answer to a request of this group, or Nothing for a request of another.
    ''' </summary>
    Private Function AnswerUserData(ByVal procNo As Long, ByVal xml As String, ByVal usrId As Long) As String
        Return Nothing
    End Function

End Class
