''' <summary>
''' Logs a user in against the server, turns the reply into a User, and initialises the shared user
''' options from the same reply. CreateLoginXML builds the credentials request and GetUserInfo sends
''' it. GetUserInfo throws when the server returns a non-zero request id, and shows the reply text
''' in a dialog when the call fails or the reply is not valid XML. Otherwise it fills the user from
''' the "result" table.
''' </summary>
Public Class ServerLogin

    ''' <summary>
    ''' Same login without an owner window, so any error dialog opens unowned.
    ''' </summary>
    Public Shared Function GetUserInfo(ByVal inName As String, ByVal inPw As String, ByVal ver As Integer) As IxsaLix.Types.User
        Return GetUserInfo(inName, inPw, Nothing, ver)
    End Function

    Public Shared Function GetUserInfo(ByVal inName As String, ByVal inPw As String, ByVal parForm As System.Windows.Forms.IWin32Window, ByVal ver As Integer) As IxsaLix.Types.User
        Dim loginXml As String = CreateLoginXML(inName, inPw, ver)
        Dim respXml As String = ""
        Dim usr As New IxsaLix.Types.User
        Dim reqId As Int64 = 0
        Dim reqComp As Boolean = False

        reqComp = SimpleInterface.ExecuteProcessF(ServerObject.Type.SBOPortableLogin, loginXml, respXml, reqId, True)
        ' A non-zero reqId is treated as a server error whose text is in respXml. This check runs
        ' before reqComp is looked at, so it throws even when the call completed.
        If Not reqId = 0 Then
            Throw New Exception(respXml)
        End If

        If reqComp Then
            Dim xmlMan As New IxsaLix.Data.XML.Manager(respXml)

            ' Id stays 0 when the reply is invalid or has no "result" table. That 0 is then passed
            ' to ServerUserOptions.CreateOptions along with the reply.
            usr.Id = 0
            If xmlMan.IsValid Then
                If xmlMan.SetTable("result") Then
                    ' Name and password are copied from the input, not from the reply.
                    usr.PW = inPw
                    usr.Name = inName
                    usr.Id = xmlMan.ValNum("usrid")
                    usr.TreeId = CInt(xmlMan.ValNum("treeid"))
                    usr.PreName = xmlMan.ValStr("prename")
                    usr.SurName = xmlMan.ValStr("name")
                    usr.Email = xmlMan.ValStr("email")
                    usr.License = CInt(xmlMan.ValNum("inavtype"))
                    ' Any non-zero isSuperAdm value counts as super admin.
                    usr.IsSuperAdmin = (xmlMan.ValNum("isSuperAdm") <> 0)
                    usr.DownloadValid = xmlMan.ValDate("dwnldvalid")
                    usr.SearchValid = xmlMan.ValDate("srchvalid")
                    usr.LSValid = xmlMan.ValDate("lsvalid")
                    usr.DownloadActive = xmlMan.ValBool("dwnld")
                    usr.SearchActive = xmlMan.ValBool("srch")
                    usr.LSActive = xmlMan.ValBool("lsdwnld")
                    usr.PubKeyUserServer = xmlMan.ValStr("pubKey")
                    usr.OnDemandTranslationActive = xmlMan.ValBool("ONDEMANDTRANSACTIVE")
                    usr.LightHouseTranslationActive = xmlMan.ValBool("LIGHTHOUSETRANSACTIVE")
                End If
            Else
                Dim dlgBox As New IxsaLix.Forms.DialogBox

                If parForm IsNot Nothing Then dlgBox.OwnerForm = parForm
                dlgBox.ShowOk(respXml, "SIP")
            End If

            ' Initialize Options
            ServerUserOptions.CreateOptions(CInt(usr.Id), respXml)
        Else
            Dim dlgBox As New IxsaLix.Forms.DialogBox

            If parForm IsNot Nothing Then dlgBox.OwnerForm = parForm
            dlgBox.ShowOk(respXml, "SIP")
        End If

        Return usr
    End Function

#Region "Private methods"
    ''' <summary>
    ''' Every login sends progType 1 and program name "INavPortable" with the given name, password
    ''' and version.
    ''' </summary>
    Private Shared Function CreateLoginXML(ByVal inName As String, ByVal inPW As String, ByVal ver As Integer) As String
        Dim xmlMan As New IxsaLix.Data.XML.Manager

        xmlMan.AddTable("info")
        xmlMan.AddField("usrnme")
        xmlMan.AddField("pw")
        xmlMan.AddField("inavvsn")
        xmlMan.AddField("progType")
        xmlMan.AddField("progTypeName")

        xmlMan.AddNew()
        xmlMan.ValStr("usrnme") = inName
        xmlMan.ValStr("pw") = inPW
        xmlMan.ValNum("inavvsn") = ver
        xmlMan.ValNum("progType") = 1
        xmlMan.ValStr("progTypeName") = "INavPortable"

        Return xmlMan.Source
    End Function
#End Region

End Class
