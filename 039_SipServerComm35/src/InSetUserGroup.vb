' Asks the server's InSetGroup process to create a user group from a term and returns the new
' group id. CreateNewUserGroupXML builds an "info" row (user id, isdrop False) and a "value" row
' (grpid 0, the term). CreateNewUserGroup sends it and reads "result".
Imports IxsaLix.Data

Public Class InSetUserGroup
    Protected m_userId As Integer
    Protected m_svr As SimpleInterface

    Public Sub New(ByVal simpleItf As SimpleInterface, ByVal usrId As Integer)
        m_svr = simpleItf
        m_userId = usrId

    End Sub

    Public Function CreateNewUserGroup(ByVal grpTerm As String) As Long
        Dim res As Long = 0
        Dim resp As String = ""

        ' Returns 0 when the call reports failure, the reply is invalid, or it has no "result"
        ' table. With several rows, the last grpId wins.
        If Me.m_svr.ExecuteProcess(SipServerComm.ServerObject.Type.InSetGroup, CreateNewUserGroupXML(grpTerm), resp) Then
            Dim xmlResp As New XML.Manager(resp)
            If xmlResp.IsValid Then
                If xmlResp.SetTable("result") Then
                    While Not xmlResp.EOF
                        res = xmlResp.ValNum("grpId")
                        xmlResp.MoveNext()
                    End While
                End If
            End If
        End If

        Return res
    End Function

    Private Function CreateNewUserGroupXML(ByVal grpTerm As String) As String
        Dim xmlMngr As New XML.Manager()

        xmlMngr.AddTable("info")
        xmlMngr.AddField("usrid")
        xmlMngr.AddField("isdrop")
        xmlMngr.AddNew()
        xmlMngr.ValNum("usrid") = Me.m_userId
        xmlMngr.ValBool("isdrop") = False

        xmlMngr.AddTable("value")
        xmlMngr.AddField("grpid")
        xmlMngr.AddField("grpterm")
        xmlMngr.AddNew()
        xmlMngr.ValNum("grpId") = 0L
        xmlMngr.ValStr("grpterm") = grpTerm

        Return xmlMngr.Source
    End Function
End Class
