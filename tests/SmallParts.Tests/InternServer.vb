Imports MessageCompClient

''' <summary>
''' Answers the procedures that a test hands to SipServerComm's intern server object, as the
''' server would: Answer gets the procedure number and the request and gives the reply.
''' </summary>
Public Class InternServer
    Implements IMessageComp

    Public Answer As Func(Of Integer, String, String)
    Public Requests As New List(Of String)

    Public Shared Function Register(ByVal procNo As Integer, ByVal answer As Func(Of Integer, String, String)) As InternServer
        ' SipServerComm reads the proxy settings from config.ini before its first request; a
        ' portable run keeps it beside the program.
        LicenceInfo.LicenceInfo.IsPortable = True
        Dim configFile As String = Application.StartupPath & "\config.ini"
        If Not IO.File.Exists(configFile) Then IO.File.WriteAllText(configFile, "[Client]" & vbCrLf & "Hostname=127.0.0.1" & vbCrLf)
        Dim s As New InternServer
        s.Answer = answer
        SipServerComm.SimpleInterface.SetInternServerServices(New Integer() {procNo})
        SipServerComm.SimpleInterface.SetInternServerObject(s)
        Return s
    End Function

    Public Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse Implements IMessageComp.ExecuteProcess
        SyncLock Requests
            Requests.Add(inXML)
        End SyncLock
        Dim r As New MessageCompResponse
        r.ReturnStr = Answer(procNo, inXML)
        Return r
    End Function

    Public Property UserId As Integer Implements IMessageComp.UserId
End Class
