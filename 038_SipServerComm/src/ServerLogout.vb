''' <summary>
''' Sends a logout request with an empty request XML through SimpleInterface and throws an Exception
''' when the process call reports failure; the response text is ignored.
''' </summary>
Public Class ServerLogout

#Region "Members"
    Private meUsrId As Integer = 0
#End Region

#Region "Public Methods"
    Public Sub Logout()
        Dim reqId As Int64
        Dim reqDone As Boolean


        Dim inXml As String = ""
        Dim outXML As String = ""

        reqId = 0

        reqDone = SimpleInterface.ExecuteProcessF(ServerObject.Type.SBOLogout, inXml, outXML, reqId, False)
        If Not reqDone Then
            Throw New Exception("Logout Failed.")
        End If


    End Sub


#End Region

End Class
