Imports Xunit

' Some parts find their files beside the program (Application.StartupPath), which under the test
' host is the host's own folder. So their tests run each scenario in a child process of the test
' assembly, started from the test's output folder. The VB test projects link this file
' (tests/Shared); such a project is an Exe.
Module ScenarioHost

    ''' <summary>
    ''' Runs one scenario (a shared method, by its class's full name and its name) in this process,
    ''' for RunInHost; exit code 0 when it passed, 1 with the failure on standard output.
    ''' </summary>
    Function Main(ByVal args() As String) As Integer
        Try
            Type.GetType(args(0)).GetMethod(args(1)).Invoke(Nothing, Nothing)
            Return 0
        Catch ex As Reflection.TargetInvocationException
            Console.WriteLine(ex.InnerException.ToString())
            Return 1
        End Try
    End Function

    ''' <summary>Runs the scenario of the class in a child process; fails with its output.</summary>
    Public Sub RunInHost(ByVal scenarios As Type, ByVal scenario As String)
        ' CodeBase, not Location: the runner may run a shadow copy from elsewhere
        Dim exe As String = New Uri(GetType(ScenarioHost).Assembly.CodeBase).LocalPath
        Dim args As String = scenarios.FullName & " " & scenario
        Dim psi As New ProcessStartInfo With {.UseShellExecute = False, .RedirectStandardOutput = True,
                                              .RedirectStandardError = True,
                                              .WorkingDirectory = IO.Path.GetDirectoryName(exe)}
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            psi.FileName = "mono"
            psi.Arguments = """" & exe & """ " & args
        Else
            psi.FileName = exe
            psi.Arguments = args
        End If
        Using p As Process = Process.Start(psi)
            Dim err = p.StandardError.ReadToEndAsync()
            Dim out As String = p.StandardOutput.ReadToEnd()
            If Not p.WaitForExit(120000) Then
                p.Kill()
                Assert.True(False, "scenario did not end: " & scenario)
            End If
            Assert.True(p.ExitCode = 0, out & err.Result)
        End Using
    End Sub

End Module
