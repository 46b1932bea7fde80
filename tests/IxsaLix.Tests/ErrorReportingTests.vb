Imports IxsaLix.Diagnostics

Public Class ErrorReportingTests

    <Fact>
    Public Sub ReportError_WritesTheErrorWithItsInnerErrorsToTheFile()
        Dim file As String = Path.Combine(Path.GetTempPath(), "ixsalix_errors_" & Guid.NewGuid.ToString("N") & ".txt")
        ' Once enabled with this path, ReportError writes to this file, and IsLogFile recognises
        ' it.
        ErrorReporting.EnableErrorReporting(file)
        Try
            Assert.True(ErrorReporting.IsLogFile(file))
            Dim failure As Exception = Nothing
            Try
                ' The nested throw gives an InvalidOperationException whose inner exception is the
                ' IOException, so both messages and the "Inner Exception: " marker must appear in
                ' the log.
                Try
                    Throw New IOException("disk full")
                Catch io As IOException
                    Throw New InvalidOperationException("download failed", io)
                End Try
            Catch ex As Exception
                failure = ex
            End Try
            ErrorReporting.ReportError(failure, "while saving EP1000000", ErrorReporting.ErrorSeverity.critical)

            Dim written As String
            ' FileShare.ReadWrite lets the test read while the reporter may still hold the file
            ' open.
            Using fs As New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), sr As New StreamReader(fs)
                written = sr.ReadToEnd
            End Using
            Assert.Contains("System.InvalidOperationException", written)
            Assert.Contains("while saving EP1000000", written)
            Assert.Contains("download failed", written)
            Assert.Contains("Inner Exception: ", written)
            Assert.Contains("disk full", written)
        Finally
            ' Runs in Finally so the log goes even when an assert fails; the last assert checks
            ' that DeleteLogFile removed it.
            ErrorReporting.DeleteLogFile()
        End Try
        Assert.False(IO.File.Exists(file))
    End Sub

End Class
