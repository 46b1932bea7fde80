' Start clears needsReset and launches a thread that sleeps timeItv seconds, then sets needsReset
' to True; timeItv must be set before Start.
Imports System.Threading

Public Class ConObjectResetTimer
    Public needsReset As Boolean
    Public timeItv As Integer
    Public Shared conObj As New ConObjectResetTimer

    Private waitReset As Thread

    Public Sub Start()
        needsReset = False
        waitReset = New Thread(AddressOf WaitUntilReset)
        waitReset.Start()
    End Sub

    Private Sub WaitUntilReset()
        Threading.Thread.Sleep(timeItv * 1000)
        needsReset = True
    End Sub
End Class
