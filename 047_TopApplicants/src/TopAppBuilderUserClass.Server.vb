Imports SipServerComm

Partial Public Class TopAppBuilderUserClass

    ''' <summary>
    ''' Asks the server (AnlTopApp, action 1) for the user's applicant groups (user classes) in the
    ''' result set Glob.serverTabId, by their count. The reply (RN/topapp) is left in xml; False when
    ''' the request fails.
    ''' </summary>
    Private Function GetAnlFromServer(ByRef xml As String) As Boolean
        Dim ix As New IxsaLix.Data.XML.Manager
        ix.AddTable("par")
        ix.AddField("svrtabid")
        ix.AddField("usrid")
        ix.AddField("action")
        ix.AddNew()
        ix.ValNum("svrtabid") = Glob.serverTabId
        ix.ValNum("usrid") = Glob.User.Id
        ix.ValNum("action") = 1
        Return SimpleInterface.ExecuteProcess(ServerObject.Type.AnlTopApp, ix.Source, xml)
    End Function

End Class
