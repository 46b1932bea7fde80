''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
''' <summary>Änderung des Passwort des Benutzer</summary>
''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
Public Class ServerPassword
    Private svr As SimpleInterface = Nothing

    Public Sub New()
        svr = New SimpleInterface()
    End Sub

    ''' =======================================================================================================
    ''' <summary>Change the password of this Server-Account</summary>
    ''' -------------------------------------------------------------------------------------------------------
    ''' <param name="username">Username</param>
    ''' <param name="oldpassword">the current SBO Password</param>
    ''' <param name="newpassword">the new SBO Password</param>
    ''' =======================================================================================================
    Public Sub Change( _
                        ByVal username As String, _
                        ByVal oldpassword As String, _
                        ByVal newpassword As String _
                        )
        Dim res As String
        Dim valid As Long
        Dim resBool As Boolean
        Dim inStr As String
        ' The request holds the user name and both passwords in one 'info' row built by GetXml.
        inStr = GetXml(username, oldpassword, newpassword)
        res = ""
        valid = 0
        resBool = False
        ' An exception from the server call is caught and discarded, leaving resBool False and res
        ' empty.
        Try
            resBool = svr.ExecuteProcessF(ServerObject.Type.SBOChangePw, inStr, res, valid, False)
        Catch ex As Exception
        End Try
        Dim result As New IxsaLix.Data.XML.Manager
        result.Source = res
        result.SetTable("result")
        ' The reply's own result is checked first, so the server's 'reason' text is thrown ahead
        ' of the generic message. Success needs pwchange equal to "TRUE" and a True return from
        ' ExecuteProcessF.
        If result.Value("pwchange") <> "TRUE" Then Throw New Exception(result.Value("reason"))

        If resBool = False Then
            Throw New Exception("Changing password failed")
        End If
    End Sub

    ''' <summary>
    ''' Builds the single-row 'info' table that Change sends; both passwords are written as plain
    ''' string fields.
    ''' </summary>
    Private Function GetXml(ByVal username As String, ByVal oldpassword As String, ByVal newpassword As String) As String
        Dim xmlDoc As New IxsaLix.Data.XML.Manager

        xmlDoc.AddTable("info")
        xmlDoc.AddField("usrnme")
        xmlDoc.AddField("oldpw")
        xmlDoc.AddField("newpw")

        xmlDoc.AddNew()

        xmlDoc.ValStr("usrnme") = username
        xmlDoc.ValStr("oldpw") = oldpassword
        xmlDoc.ValStr("newpw") = newpassword

        Return xmlDoc.Source
    End Function
End Class
