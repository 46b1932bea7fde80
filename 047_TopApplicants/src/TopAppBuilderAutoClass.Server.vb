Imports SipServerComm

Partial Public Class TopAppBuilderAutoClass

    ''' <summary>
    ''' Asks the server (AnlTopApp, action 0) for the top maxCnt automatic applicant classes of the
    ''' result set Glob.serverTabId. The reply (RN/topapp) is left in xml; False when the request
    ''' fails.
    ''' </summary>
    Private Function getAnlFromServer(ByRef xml As String, ByVal maxCnt As Long) As Boolean
        Dim ix As New IxsaLix.Data.XML.Manager
        ix.AddTable("par")
        ix.AddField("svrtabid")
        ix.AddField("usrid")
        ix.AddField("action")
        ix.AddField("maxCnt")
        ix.AddNew()
        ix.ValNum("svrtabid") = Glob.serverTabId
        ix.ValNum("usrid") = Glob.User.Id
        ix.ValNum("action") = 0
        ix.ValNum("maxCnt") = maxCnt
        Return SimpleInterface.ExecuteProcess(ServerObject.Type.AnlTopApp, ix.Source, xml)
    End Function

End Class
