Imports IxsaLix.Controls
Imports System.Drawing

Public Class FormBigFigure
    Inherits IxsaLix.Forms.SipSimpleForm

    Private Sub FormBigFigure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim hIcon As IntPtr = My.Resources.patentView.GetHicon
        Me.Icon = CType(Icon.FromHandle(hIcon).Clone(), Icon)
        IxsaLix.WindowsAPI.User32.DestroyIcon(hIcon)

        Me.BackColor = System.Drawing.Color.White
    End Sub
    Private Sub FormBigFigure_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' When the user closes it, cancel the close and only hide, so this form and its image control survive for the next
        ' SetPicture call.
        If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing Then
            e.Cancel = True
            Me.Visible = False
        End If
    End Sub
    Public Sub SetPicture(inImage As Drawing.Image)
        imgFigure.SetPicture(inImage)
    End Sub
End Class
