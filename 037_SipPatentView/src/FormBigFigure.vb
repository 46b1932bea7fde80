Imports IxsaLix.Controls
Imports System.Drawing

Public Class FormBigFigure
    Inherits IxsaLix.Forms.SipSimpleForm

    Private Sub FormBigFigure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = Icon.FromHandle(My.Resources.patentView.GetHicon)

        Me.BackColor = System.Drawing.Color.White
    End Sub
    Private Sub FormBigFigure_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancel the close and only hide, so this form and its image control survive for the next
        ' SetPicture call.
        e.Cancel = True
        Me.Visible = False
    End Sub
    Public Sub SetPicture(inImage As Drawing.Image)
        imgFigure.SetPicture(inImage)
    End Sub
End Class
