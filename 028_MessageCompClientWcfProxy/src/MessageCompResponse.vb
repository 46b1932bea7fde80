Namespace Global.MessageCompClient

    ''' <summary>
    ''' The answer of a server process: ReturnId is the return code (0 when the client had no
    ''' error), ReturnStr the answer XML or the error text.
    ''' </summary>
    Public Class MessageCompResponse

        Public Property ReturnId As Long = 0
        Public Property ReturnStr As String = ""

    End Class

End Namespace
