Namespace Global.MessageCompClient

    ''' <summary>
    ''' PGP-encrypted requests over WCF. Hands each request on to WcfClient.SimpleInterface, the
    ''' client with the request list, the retries and the error dialog, which sends through
    ''' WcfClient.ClientInterface.
    ''' </summary>
    Public Class WcfMsgComp
        Implements IMessageComp

        Private meClient As New WcfClient.SimpleInterface

        Public Property UserId As Integer Implements IMessageComp.UserId

        Public Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse Implements IMessageComp.ExecuteProcess
            Dim response As New MessageCompResponse
            Dim outResult As String = ""
            Dim outRetId As Long = 0

            meClient.ExecuteProcess(procNo, inXML, outResult, outRetId)
            response.ReturnStr = outResult
            response.ReturnId = outRetId
            Return response
        End Function

    End Class

End Namespace
