Namespace Global.MessageCompClient

    ''' <summary>
    ''' Unencrypted requests over WCF: hands each request on to WcfClient.ClientInterface's
    ''' SendSyncRequest.
    ''' </summary>
    Public Class WcfMsgCompUnencrypted
        Implements IMessageComp

        ''' <summary>
        ''' One ClientInterface, made once with Nothing as its argument, serves every request of
        ''' this instance.
        ''' </summary>
        Private meClient As New WcfClient.ClientInterface(Nothing)

        Public Property UserId As Integer Implements IMessageComp.UserId

        Public Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse Implements IMessageComp.ExecuteProcess
            Dim response As New MessageCompResponse
            Dim retCode As Long = 0

            ' The request goes out under "SrchObj", as in the other IMessageComp classes, and the
            ' string returned becomes ReturnStr.
            response.ReturnStr = meClient.SendSyncRequest("SrchObj", inXML, procNo, retCode, "")
            ' retCode starts at 0 and keeps it unless SendSyncRequest sets it.
            response.ReturnId = retCode
            Return response
        End Function

    End Class

End Namespace
