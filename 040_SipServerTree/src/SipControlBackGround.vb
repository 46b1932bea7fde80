''' <summary>
''' Paints the background of a bar panel (menu bar, OK/Cancel bar) with the blue button gradient,
''' and repaints it when the panel is resized. 037's FormPatentView names the same class, with the
''' panel alone.
''' </summary>
Friend Class SipControlBackGround

    Public Enum SipControlGradientSyle
        Vertical = 1
    End Enum

    Private WithEvents meCtrl As Control
    Private meStyle As SipControlGradientSyle

    Public Sub New(ByVal inCtrl As Control)
        Me.New(inCtrl, SipControlGradientSyle.Vertical)
    End Sub

    Public Sub New(ByVal inCtrl As Control, ByVal inStyle As SipControlGradientSyle)
        meCtrl = inCtrl
        meStyle = inStyle
        meCtrl.Invalidate()
    End Sub

    Private Sub meCtrl_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles meCtrl.Paint
        IxsaLix.Controls.RectangleFiller.FillRectangle(e.Graphics, meCtrl.ClientRectangle)
    End Sub

    Private Sub meCtrl_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles meCtrl.Resize
        meCtrl.Invalidate()
    End Sub

End Class
