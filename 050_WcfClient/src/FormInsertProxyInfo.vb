''' <summary>
''' On OK, copies the user and password boxes into the public usrNme and pwd fields and closes;
''' otherwise both stay Nothing.
''' </summary>
Public Class FormInsertProxyInfo
    Public pwd As String
    Public usrNme As String

    Private Sub FormInsertProxyInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        pwd = txtPwd.Text
        usrNme = txtUser.Text
        Me.Close()
    End Sub
End Class
