' Stands in for the central message server (the maker's, absent): the result set's families and years for the evaluation.
Imports IxsaLix.Data.XML

Partial Public Class Procedures

    ''' <summary>
    ''' The answer to a request of this group, or Nothing for a request of another.
    ''' </summary>
    Private Function AnswerEvaluation(ByVal procNo As Long, ByVal xml As String, ByVal usrId As Long) As String
        Return Nothing
    End Function

End Class
