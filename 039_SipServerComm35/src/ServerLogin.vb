' Logs a user in by sending name, password and program version to the server, then turns the first
' "result" row of the reply into a User. The two GetUserInfo overloads differ only in the owner
' window passed to the dialogs. Failures are not thrown: the server text is shown in a message box
' and a User is still returned, so callers must inspect its fields.
Imports IxsaLix.Data.XML
Imports IxsaLix.Forms
Imports IxsaLix.Types

Public Class ServerLogin
    Public Shared Function GetUserInfo(ByVal inName As String, ByVal inPw As String, ByVal ver As Integer) As User
        Return GetUserInfo(inName, inPw, Nothing, ver)
    End Function
    ''' <summary>
    ''' A new SimpleInterface is created for each call instead of being shared.
    ''' </summary>
    Public Shared Function GetUserInfo(ByVal inName As String, ByVal inPw As String, ByVal parForm As System.Windows.Forms.IWin32Window, ByVal ver As Integer) As User
        Dim svrCon As New SimpleInterface
        Dim request As String = CreateLoginXML(inName, inPw, ver)
        Dim result As String = ""
        Dim usr As New User
        Dim newUsrId As Long = 0

        ' With ShowErrorWindow off, this method reports failures itself through the DialogBox
        ' calls below.
        svrCon.ShowErrorWindow = False

        Dim bSuccess As Boolean = False

        bSuccess = svrCon.ExecuteProcessF(ServerObject.Type.SBOPortableLogin, request, result, newUsrId, True)


        If bSuccess Then
            Dim mng As New Manager(result)
            ' Id is set to 0 first, so it stays 0 when the reply is invalid or has no "result"
            ' table. Only the invalid case shows a dialog.
            usr.Id = 0
            If mng.IsValid Then
                If mng.SetTable("result") Then
                    ' Name and password are taken from the caller, not from the reply.
                    usr.PW = inPw
                    usr.Name = inName
                    usr.Id = mng.ValNum("usrid")
                    usr.TreeId = mng.ValNum("treeid")
                    usr.PreName = mng.ValStr("prename")
                    usr.SurName = mng.ValStr("name")
                    usr.Email = mng.ValStr("email")
                    usr.License = mng.ValNum("inavtype")
                    ' Any nonzero isSuperAdm value counts as true.
                    usr.IsSuperAdmin = (mng.ValNum("isSuperAdm") <> 0)

                    'Set the stored rights, if CheckLicence fails (no server connection)
                    usr.DownloadValid = mng.ValDate("dwnldvalid")
                    usr.SearchValid = mng.ValDate("srchvalid")
                    usr.LSValid = mng.ValDate("lsvalid")
                    usr.DownloadActive = mng.ValBool("dwnld")
                    usr.SearchActive = mng.ValBool("srch")
                    usr.LSActive = mng.ValBool("lsdwnld")

                End If
            Else
                With New DialogBox
                    .OwnerForm = parForm
                    .ShowOk(result, "SIP")
                End With
            End If
        Else
            ' The call itself failed: the dialog shows the result text and the default User is
            ' returned.
            With New DialogBox
                .OwnerForm = parForm
                .ShowOk(result, "SIP")
            End With
        End If

        Return usr
    End Function

    ''' <summary>
    ''' Builds a single "info" row; the password goes into the request text as given.
    ''' </summary>
    Private Shared Function CreateLoginXML(ByVal inName As String, ByVal inPw As String, ByVal ver As Integer) As String
        Dim mng As New Manager

        mng.AddTable("info")
        mng.AddField("usrnme")
        mng.AddField("pw")
        mng.AddField("inavvsn")
        mng.AddField("progType")
        mng.AddField("progTypeName")

        mng.AddNew()
        mng.ValStr("usrnme") = inName
        mng.ValStr("pw") = inPw
        mng.ValNum("inavvsn") = ver
        mng.ValNum("progType") = 1 'Portable Ver is 1, Desktop Ver is 0
        mng.ValStr("progTypeName") = "INavPortable"

        Return mng.Source
    End Function
End Class
