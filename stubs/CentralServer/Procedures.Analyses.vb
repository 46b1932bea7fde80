' Stands in for the central message server (the maker's, absent): the top lists and the analyses per year (141, 142, 138, 139, 152).
Imports IxsaLix.Data.XML

Partial Public Class Procedures

    ''' <summary>
    ''' The answer to a request of this group, or Nothing for a request of another.
    ''' </summary>
    Private Function AnswerAnalyses(ByVal procNo As Long, ByVal xml As String) As String
        If procNo = 141 Then Return "<RN><topapp/></RN>"
        Return Nothing
    End Function

End Class
