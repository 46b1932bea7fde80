' Runs one scenario of ViewerScenarios by name in this process, for ViewerTests.RunInHost; exit
' code 0 when it passed, 1 with the failure on standard output.
Module Program

    Function Main(ByVal args() As String) As Integer
        Try
            GetType(ViewerScenarios).GetMethod(args(0)).Invoke(Nothing, Nothing)
            Return 0
        Catch ex As Reflection.TargetInvocationException
            Console.WriteLine(ex.InnerException.ToString())
            Return 1
        End Try
    End Function

End Module
