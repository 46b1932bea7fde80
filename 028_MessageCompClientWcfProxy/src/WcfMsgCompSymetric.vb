Namespace Global.MessageCompClient

    ''' <summary>
    ''' Requests over WCF encrypted with a symmetric key (the portable version). Hands each request
    ''' on to WcfClient.SymmetricClientInterface: procNo 131 and 9 log in and fetch the key, every
    ''' other procNo is encrypted with it.
    ''' </summary>
    Public Class WcfMsgCompSymetric
        Implements IMessageComp

        Private meWcfMngr As New WcfClient.WcfManager

        Public Property UserId As Integer Implements IMessageComp.UserId

        Public Function ExecuteProcess(ByVal procNo As Integer, ByVal inXML As String) As MessageCompResponse Implements IMessageComp.ExecuteProcess
            Dim response As New MessageCompResponse
            Dim retCode As Integer = 0
            Dim showErrorWindow As Boolean = False
            Dim retErrMsg As String = ""
            Dim client As New WcfClient.SymmetricClientInterface(meWcfMngr.GetProxyObj(False, False), 0, meWcfMngr)

            response.ReturnStr = client.SendSyncEncRequest("SrchObj", inXML, procNo, retCode, "", showErrorWindow, retErrMsg)
            response.ReturnId = retCode
            Return response
        End Function

    End Class

End Namespace
