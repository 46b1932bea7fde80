Namespace Controls
    ''' <summary>
    ''' Fills a rectangle in two halves, like the button backgrounds: the upper half with a
    ''' vertical gradient from c1 to c2, the lower half from c3 to c4. Without colours the normal
    ''' blue button colours are used.
    ''' </summary>
    Public Class RectangleFiller

        Public Shared Sub FillRectangle(ByVal g As Graphics, ByVal rect As Rectangle)
            Dim upper As Constants.Colors.ButtonColor = Constants.Colors.GetColor(Constants.Colors.ColorStyle.blue, Constants.MouseState.normal, True)
            Dim lower As Constants.Colors.ButtonColor = Constants.Colors.GetColor(Constants.Colors.ColorStyle.blue, Constants.MouseState.normal, False)
            FillRectangle(g, rect, upper.Color1, upper.Color2, lower.Color1, lower.Color2)
        End Sub

        Public Shared Sub FillRectangle(ByVal g As Graphics, ByVal rect As Rectangle, ByVal c1 As Color, ByVal c2 As Color, ByVal c3 As Color, ByVal c4 As Color)
            If rect.Width <= 0 Or rect.Height <= 0 Then Return
            ' For a height of 21 the upper half gets rows 0 to 9 and the lower half the other 11.
            Dim upperHeight As Integer = rect.Height \ 2
            Dim upperRect As New Rectangle(rect.X, rect.Y, rect.Width, upperHeight)
            Dim lowerRect As New Rectangle(rect.X, rect.Y + upperHeight, rect.Width, rect.Height - upperHeight)
            ' LinearGradientBrush rejects an empty rectangle, so a 1-pixel high rect draws only
            ' its lower half.
            If upperRect.Height > 0 Then
                Using b As New Drawing2D.LinearGradientBrush(upperRect, c1, c2, Drawing2D.LinearGradientMode.Vertical)
                    g.FillRectangle(b, upperRect)
                End Using
            End If
            Using b As New Drawing2D.LinearGradientBrush(lowerRect, c3, c4, Drawing2D.LinearGradientMode.Vertical)
                g.FillRectangle(b, lowerRect)
            End Using
        End Sub

    End Class
End Namespace
