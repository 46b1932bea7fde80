Namespace Controls
''' <summary>
''' Pressing the mouse and the drawing of the radio, play and arrow styles.
''' </summary>
Partial Public Class SipSimpleButton

    ''' <summary>
    ''' A left press shows the pressed look and keeps the point for the drag distance in MouseMove.
    ''' </summary>
    Private Sub Me_MouseDown(sender As Object, e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            mDown = True
            mDownPos = New Point(e.X, e.Y)
            PaintButton(GetGraphicsObject)
        End If
    End Sub

    ''' <summary>
    ''' Like DrawCheck, with the radio images.
    ''' </summary>
    Private Sub DrawRadio(g As Graphics)
        Dim radioImg As Bitmap
        Dim imgX As Integer = 5
        Dim imgY As Integer = CInt(Me.Height / 2 - 8)

        If (mHover Or mDown) And meChecked Then
            radioImg = GlobMain.Glob.Image.RadioBoxCheckedAct
        ElseIf mHover Or mDown Then
            radioImg = GlobMain.Glob.Image.RadioBoxUncheckedAct
        ElseIf meChecked Then
            radioImg = GlobMain.Glob.Image.RadioBoxCheckedNorm
        Else
            radioImg = GlobMain.Glob.Image.RadioBoxUncheckedNorm
        End If

        g.DrawImage(radioImg, imgX, imgY, radioImg.Width, radioImg.Height)
    End Sub

    ''' <summary>
    ''' A triangle pointing right in the square the stop style fills. Example: Height 24 gives
    ''' the points (6,6), (18,12) and (6,18).
    ''' </summary>
    Private Sub DrawPlayImg(g As Graphics)
        Dim leftPos As Integer = 6
        Dim topPos As Integer = 6
        Dim side As Integer = Me.Height - topPos * 2
        Dim playBrush As New SolidBrush(Color.FromArgb(68, 68, 68))
        If Not Me.Enabled Then playBrush = New SolidBrush(Color.Gray)

        Dim pts() As Point = {New Point(leftPos, topPos), _
                              New Point(leftPos + side, topPos + CInt(side / 2)), _
                              New Point(leftPos, topPos + side)}
        g.FillPolygon(playBrush, pts)
    End Sub

    ''' <summary>
    ''' A filled triangle centred on the button, pointing up or down. Example: 17x17 gives the
    ''' points (4,10), (12,10) and (8,6) for up.
    ''' </summary>
    Private Sub DrawArrow(g As Graphics, isUp As Boolean)
        Dim arrowBrush As New SolidBrush(Color.FromArgb(68, 68, 68))
        If Not Me.Enabled Then arrowBrush = New SolidBrush(Color.Gray)
        Dim midX As Integer = CInt(Me.Width / 2)
        Dim midY As Integer = CInt(Me.Height / 2)
        Dim pts() As Point
        If isUp Then
            pts = New Point() {New Point(midX - 4, midY + 2), New Point(midX + 4, midY + 2), New Point(midX, midY - 2)}
        Else
            pts = New Point() {New Point(midX - 4, midY - 2), New Point(midX + 4, midY - 2), New Point(midX, midY + 2)}
        End If
        g.FillPolygon(arrowBrush, pts)
    End Sub

End Class
End Namespace
