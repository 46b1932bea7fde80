' Stands in for the central message server (the maker's, absent): the segment tree (50), InAdmin's segments, groups and their permissions.
Imports IxsaLix.Data.XML

Partial Public Class Procedures

    ''' <summary>
    ''' The answer to a request of this group, or Nothing for a request of another.
    ''' </summary>
    Private Function AnswerSegments(ByVal procNo As Long, ByVal xml As String, ByVal usrId As Long) As String
        Return Nothing
    End Function

End Class
