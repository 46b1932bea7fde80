Namespace Global.MessageCompClient

    ''' <summary>
    ''' Unencrypted requests over .NET Remoting (http://Hostname:Port/MsgCompServer from config.ini),
    ''' through WcfClient.ClientRemoting's remote object and the Shared session string of
    ''' MsgCompClient.Session. A remote object that cannot be had throws.
    ''' </summary>
    Public Class RemotingCompUnencrypted
        Implements IMessageComp

        Public Property UserId As Integer Implements IMessageComp.UserId

        Public Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse Implements IMessageComp.ExecuteProcess
            Dim response As New MessageCompResponse
            Dim remObj As MsgCompWCFSvc.Itf = New WcfClient.ClientRemoting().GetRemObj()
            Dim xmlStr As String = inXML
            Dim retCode As Long = 0
            Dim errMsg As String = ""
            Dim snStr As String = MsgCompClient.Session.snStr

            If remObj Is Nothing Then
                Throw New Exception("unable to get remote object, no internet connection?")
            End If
            If snStr = "" Then
                snStr = New MsgCompClient.Session().GetSnStr(remObj, "0", errMsg)
            End If
            ' The server answers 1 when the answer XML is in xmlStr.
            If remObj.SyncRequest("SrchObj", xmlStr, procNo, retCode, errMsg, snStr) = 1 Then
                response.ReturnStr = xmlStr
                response.ReturnId = retCode
            Else
                response.ReturnStr = errMsg
                response.ReturnId = -1
            End If
            Return response
        End Function

    End Class

End Namespace
