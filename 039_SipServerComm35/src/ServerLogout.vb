' Sends an empty logout request through a new SimpleInterface and throws a plain Exception when
' the call reports failure.
Imports IxsaLix.Data.XML

''' <summary>
'''  Do logout the actual user
''' </summary>
Public Class ServerLogout
    Private svr As SimpleInterface = Nothing
    Private meUsrId As Integer = 0

    Public Sub New()
        svr = New SimpleInterface
    End Sub

    Public Sub Logout()
        Dim req As String = ""
        Dim isOk As Boolean
        Dim resp As String = ""
        Dim logoutRes As Long = 0

        ' The response text and returned id are not read; only the success flag matters.
        isOk = svr.ExecuteProcessF(ServerObject.Type.SBOLogout, req, resp, logoutRes, False)
        If Not isOk Then
            Throw New Exception("Logout Failed.")
        End If
    End Sub
End Class
