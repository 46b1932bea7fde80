' Sends a free-text error report to the server, with the first line holding the user id and name,
' and throws when the returned processing value is not zero.
Imports System.Text
Imports IxsaLix.Data
Imports IxsaLix.Types

Public Class ErrorReport

    Public Sub New()

    End Sub

    Public Sub SubmitErrorReport(userid As Int64, username As String, text As String)

        Dim link As String = ""
        Dim proTime As Int64
        proTime = 0
        Dim sb As New StringBuilder
        sb.AppendLine(userid.ToString & " " & username)
        sb.Append(text)
        SimpleInterface.ExecuteProcess(ServerObject.Type.InErrorReport, sb.ToString, link, proTime)
        If proTime <> 0 Then
            Throw New Exception("Sending error report failed")
        End If

    End Sub

End Class
